' Obsolete service kinds; values run 0 to 7, then jump to 10 and 11, leaving 8 and 9 unused.
Namespace MxCompris

<Obsolete("Use Brinofen.BusinessObjects.Livelink.SalesServiceType instead.")> _
Public Enum ServiceType
	TakeOut
	PickUp
	Delivery
	EatIn
	DriveThru
	Catering
	OnlinePickup
	OnlineDelivery
	KioskDineIn = 10
	KioskTakeOut = 11
End Enum

End Namespace
