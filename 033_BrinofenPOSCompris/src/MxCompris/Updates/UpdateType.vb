' Eight update kinds, from Employee (0) through SalesItemCategory (7).
Namespace MxCompris.Updates
Public Enum UpdateType
	Employee
	InventoryItem
	InventoryItemGroup
	InventoryItemSubGroup
	SalesItem
	SalesItemGroup
	SalesItemDepartment
	SalesItemCategory
End Enum
End Namespace
