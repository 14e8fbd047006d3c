' Exposes four comma-separated id lists stored under app settings keys, each through a shared
' read-write property and a _KeyExists check. Getters pass the key and a built-in string to
' GetStringValue, and setters pass the new value to SetStringValue. Each _KeyExists asks the
' provider's AppSettings directly whether the key is present. Each key name appears in three
' places, so renaming a setting means changing all three.
Imports MX.Configuration

Public NotInheritable Class SyreBexTLComprisConfiguration
	Inherits MxAppSettingsBase

	Public Shared Property SyreBexTLComprisHalfPartIds() As String
		Get
			' No parsing happens here; the list comes back as one string such as the built-in
			' "290,264".
			Return MxAppSettingsBase.GetStringValue("SyreBexTLComprisHalfPartIds", "290,264")
		End Get
		Set(ByVal value As String)
			MxAppSettingsBase.SetStringValue("SyreBexTLComprisHalfPartIds", value)
		End Set
	End Property

	Public Shared ReadOnly Property SyreBexTLComprisHalfPartIds_KeyExists() As Boolean
		Get
			' Checks the provider directly rather than through GetStringValue, so it reports
			' whether the key is configured, whatever the getter returns.
			Return MxAppSettingsBase.Provider.AppSettings("SyreBexTLComprisHalfPartIds") IsNot Nothing
		End Get
	End Property

	Public Shared Property SyreBexTLComprisAllowedModifierIds() As String
		Get
			Return MxAppSettingsBase.GetStringValue("SyreBexTLComprisAllowedModifierIds", "281,279")
		End Get
		Set(ByVal value As String)
			MxAppSettingsBase.SetStringValue("SyreBexTLComprisAllowedModifierIds", value)
		End Set
	End Property

	Public Shared ReadOnly Property SyreBexTLComprisAllowedModifierIds_KeyExists() As Boolean
		Get
			Return MxAppSettingsBase.Provider.AppSettings("SyreBexTLComprisAllowedModifierIds") IsNot Nothing
		End Get
	End Property

	Public Shared Property SyreBexTLComprisHalfAndHalfPizzaIds() As String
		Get
			Return MxAppSettingsBase.GetStringValue("SyreBexTLComprisHalfAndHalfPizzaIds", "1384")
		End Get
		Set(ByVal value As String)
			MxAppSettingsBase.SetStringValue("SyreBexTLComprisHalfAndHalfPizzaIds", value)
		End Set
	End Property

	Public Shared ReadOnly Property SyreBexTLComprisHalfAndHalfPizzaIds_KeyExists() As Boolean
		Get
			Return MxAppSettingsBase.Provider.AppSettings("SyreBexTLComprisHalfAndHalfPizzaIds") IsNot Nothing
		End Get
	End Property

	Public Shared Property SyreBexTLComprisSurchargeItemIds() As String
		Get
			Return MxAppSettingsBase.GetStringValue("SyreBexTLComprisSurchargeItemIds", "1865")
		End Get
		Set(ByVal value As String)
			MxAppSettingsBase.SetStringValue("SyreBexTLComprisSurchargeItemIds", value)
		End Set
	End Property

	Public Shared ReadOnly Property SyreBexTLComprisSurchargeItemIds_KeyExists() As Boolean
		Get
			Return MxAppSettingsBase.Provider.AppSettings("SyreBexTLComprisSurchargeItemIds") IsNot Nothing
		End Get
	End Property

End Class
