Imports System.Web.UI.WebControls
Imports System.Web.Caching
Imports System.Globalization
Imports System.Threading.Thread
Imports System.Text.RegularExpressions
Imports Brinofen.BusinessObjects
Imports Brinofen.Data.LocalisationData
Imports RENVATEC.Utilities

Public Class LocalisationService

	Sub New()

	End Sub

	Public Const MinorCurrencyToken As String = "_"
	Public Const CurrencyToken As String = "$"

	''' <summary>
	''' Defaults to "en-AU". The UI culture takes the name as given. CreateSpecificCulture maps a
	''' neutral name such as "fr" to a specific culture so that formatting has region data. An
	''' unknown name throws an ArgumentException subtype, which is ignored and leaves the thread
	''' unchanged.
	''' </summary>
	Public Shared Sub ApplyCulture(Optional ByVal culture As String = "en-AU")

		Try

			Dim cultureInfo As New CultureInfo(culture)
			Dim currentSettings As CultureInfo = CultureInfo.CreateSpecificCulture(culture)

			Threading.Thread.CurrentThread.CurrentUICulture = cultureInfo
			Threading.Thread.CurrentThread.CurrentCulture = currentSettings

		Catch ex As ArgumentException
		End Try

	End Sub

	Public Shared Function FormatCurrencyLabel(ByVal text As String, ByVal entityId As String, ByVal useEntityId As Boolean, ByVal currencyCode As String) As String

		Dim formattedText As String = text

		If (useEntityId) Then
			Dim entityIdInt As Long
			If (String.IsNullOrEmpty(entityId)) Then
				entityIdInt = 0
			Else
				' Long.Parse throws on text that is not a whole number. An empty or null id
				' becomes 0.
				entityIdInt = Long.Parse(entityId)
			End If
			formattedText = Brinofen.Services.LocalisationService.FormatCurrencyLabel(text, entityIdInt)
		Else
			formattedText = Brinofen.Services.LocalisationService.FormatCurrencyLabel(text, currencyCode)
		End If

		Return formattedText

	End Function

	''' <summary>
	''' Formats the currency label.
	''' </summary>
	''' <param name="text">The label containing data to replace.</param>
	''' <param name="entityId">The entity identifier.</param>
	''' <returns></returns>
	''' <remarks>Given a label with symbols to replace, replaces label id and then value.
	''' </remarks>
	''' <example></example>
	Public Shared Function FormatCurrencyLabel(ByVal text As String, ByVal entityId As Long) As String

		Dim ec As EntityCurrency = EntityService.GetEntityCurrency(entityId)
		If ec IsNot Nothing Then
			text = ReplaceSymbols(text, ec.Symbol, ec.MinorSymbol)
		End If

		Return text

	End Function

	''' <summary>
	''' Formats the currency label.
	''' </summary>
	''' <param name="text">The label containing data to replace.</param>
	''' <param name="currencyCode">The user specified currency code.</param>
	''' <returns></returns>
	''' <remarks>Given a label with symbols to replace, replaces label id and then value.
	''' </remarks>
	''' <example></example>
	Public Shared Function FormatCurrencyLabel(ByVal text As String, ByVal currencyCode As String) As String

		Dim info As CurrencyInfo = GetCurrencyInfo(currencyCode)
		If info IsNot Nothing Then
			text = ReplaceSymbols(text, info.Symbol, info.MinorSymbol)
		End If

		Return text

	End Function

	''' <summary>
	''' Replaces "$" first and then "_". Any underscore in the label, and any underscore inside the
	''' inserted major symbol, becomes the minor symbol. Example: "Total ($)" with symbol "€" gives
	''' "Total (€)".
	''' </summary>
	Private Shared Function ReplaceSymbols(ByVal text As String, ByVal currencySymbol As String, ByVal currencyMinorSymbol As String) As String
		text = text.Replace(CurrencyToken, currencySymbol)
		text = text.Replace(MinorCurrencyToken, currencyMinorSymbol)
		Return text
	End Function

	''' <summary>
	''' Parses with the entity's currency format. Text that cannot be parsed yields 0, because
	''' TryParse writes 0 on failure. Example: "$1,234.50" under en-AU gives 1234.5.
	''' </summary>
	Public Shared Function GetCurrencyValue(ByVal value As String, ByVal entityID As Long) As Decimal

		GetCurrencyValue = 0
		Decimal.TryParse(value, System.Globalization.NumberStyles.Currency, GetEntityCultureNumberFormat(entityID), GetCurrencyValue)

	End Function

	Public Shared Function FormatCurrencyValue(ByVal value As Decimal, ByVal entityID As Long, ByVal symbolOnly As Boolean, Optional ByVal decimalDigits As Int32 = 2) As String

		Dim culture As System.Globalization.CultureInfo
		' An id of 0 means "no entity": the thread's CurrentCulture is used instead of the
		' entity's culture.
		If entityID = 0 Then
			culture = CurrentThread.CurrentCulture
		Else
			culture = EntityService.GetEntityCulture(entityID)
		End If

		If (symbolOnly) Then
			Return culture.NumberFormat.CurrencySymbol
		Else
			' "C" plus the digit count, e.g. "C2". 1234.5 under en-AU gives "$1,234.50".
			Return value.ToString("C" + decimalDigits.ToString, culture)
		End If

	End Function

	Public Shared Function FormatCurrencyValueNoSymbol(ByVal value As Decimal, ByVal entityID As Long, Optional ByVal decimalDigits As Int32 = 2) As String

		Dim culture As System.Globalization.CultureInfo
		If entityID = 0 Then
			culture = CurrentThread.CurrentCulture
		Else
			culture = EntityService.GetEntityCulture(entityID)
		End If

		' Passing 2 means "use the culture's CurrencyDecimalDigits", so an explicit 2 cannot be
		' forced. A culture with 0 currency digits gives "n0", and 1234.5 becomes "1,235" with its
		' separators. Any other value is used as given.
		Dim formatString As String = String.Format("n{0}", If(decimalDigits = 2, culture.NumberFormat.CurrencyDecimalDigits, decimalDigits))

		Return value.ToString(formatString, culture)

	End Function

	Public Shared Function FormatCurrencyValueNoSymbol(ByVal value As Double, ByVal entityID As Long) As String

		' CDec throws OverflowException for doubles outside the Decimal range.
		Return FormatCurrencyValueNoSymbol(CDec(MxDataUtility.CoalesceDouble(value, 0)), entityID, 2)

	End Function

	Public Shared ReadOnly Property GetCurrentCultureCurrencySymbol() As String
		Get
			' This reads the UI culture, whereas the formatting methods above use CurrentCulture
			' or the entity culture. The symbols can differ.
			Return Threading.Thread.CurrentThread.CurrentUICulture.NumberFormat.CurrencySymbol
		End Get
	End Property


	Public Shared ReadOnly Property GetEntityCultureNumberFormat(ByVal entityId As Long) As System.Globalization.NumberFormatInfo
		Get
			Dim culture As System.Globalization.CultureInfo
			If entityId = 0 Then
				culture = CurrentThread.CurrentCulture
			Else
				culture = EntityService.GetEntityCulture(entityId)
			End If
			Return culture.NumberFormat
		End Get
	End Property

    Public Shared Function FormatNumberAsLocalCurrency(ByVal number As Double) As String

        ' "{0:c}" formats with the thread's CurrentCulture.
        Return String.Format("{0:c}", number)

    End Function

    Public Shared Function FormatNumberAsLocalCurrency(ByVal number As Integer) As String

        Return String.Format("{0:c}", number)

    End Function

    ''' <summary>
	''' Returns the Australian English culture.
    ''' </summary>
	Public Shared ReadOnly Property AustralianCulture() As System.Globalization.CultureInfo
		Get
            ' A new instance is built on each call.
            Return New System.Globalization.CultureInfo("en-AU")
        End Get
	End Property

	''' <summary>
	''' Returns the previous UI culture so the caller can restore it. Returns Nothing when the name
	''' is invalid and the policy does not rethrow.
	''' </summary>
	Public Shared Function SwapCurrentCulture(ByVal NewCultureName As String) As System.Globalization.CultureInfo

		Try
			Return LocalisationService.SwapCurrentCulture(New System.Globalization.CultureInfo(NewCultureName))
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
			Return Nothing
		End Try

	End Function

	Public Shared Function SwapCurrentCulture(ByVal NewCulture As System.Globalization.CultureInfo) As System.Globalization.CultureInfo

		Dim OldCulture As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
		Threading.Thread.CurrentThread.CurrentUICulture = NewCulture
		' Only the old UI culture is returned. Restoring through this method rebuilds
		' CurrentCulture from it, not from the old CurrentCulture.
		Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(NewCulture.Name)

		Return OldCulture

	End Function

	Public Shared Function GetCurrentCulture() As System.Globalization.CultureInfo

		Return Threading.Thread.CurrentThread.CurrentUICulture

	End Function

	''' <summary>
	''' Returns information on the specified currency, or nothing.
	''' </summary>
	Public Shared Function GetCurrencyInfo(ByVal currencyCode As String) As BusinessObjects.CurrencyInfo
        Dim ci As CurrencyInfo = Nothing
		Try
            Using dr As IDataReader = qryRENVATECRegional_FindCurrencyInfoByCurrencyCode_Reader(currencyCode, Nothing)

			' Only the first matching row is used.
			If dr.Read Then
                ci = New CurrencyInfo(dr, True)
			End If
            End Using
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try
		Return ci

	End Function

	''' <summary>
	''' Gets a denomination set for the entity's currency
	''' </summary>
	''' <param name="entityId">the entity to whose currency we will be looking</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetDenominationSet(ByVal entityId As Long) As DenominationSet

		' When the entity has no currency this is Nothing. The call below then raises
		' NullReferenceException, which goes through the policy and, if swallowed, yields Nothing.
		Dim currencyCode As CurrencyInfo = GetCurrencyInfo(entityId)
        Dim ds As DenominationSet = Nothing
		Try
            ds = currencyCode.GetDenominationSet()
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return ds

	End Function

    Public Shared Function GetDenominationSet(ByVal currencyCode As String) As DenominationSet

        Dim currencyInfo As CurrencyInfo = GetCurrencyInfo(currencyCode)
        Dim ds As DenominationSet = Nothing
        Try
            ds = currencyInfo.GetDenominationSet()
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return ds

    End Function


	''' <summary>
	''' Given an entity, gets the currencyinfo from the entitycurrency object.
	''' </summary>
	Public Shared Function GetCurrencyInfo(ByVal entityId As Long) As BusinessObjects.CurrencyInfo

        Dim ci As CurrencyInfo = Nothing
		Try
			Dim ec As EntityCurrency = EntityService.GetEntityCurrency(entityId)
			If ec IsNot Nothing Then
				' Only an entity with a currency returns a value. Otherwise, or after a swallowed
				' error, the result is Nothing.
				Return GetCurrencyInfo(ec.CurrencyCode)
			End If
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try
		Return ci

	End Function

	Public Shared Function GetCultureById(ByVal cultureID As Long) As String
		Dim cultureString As String = String.Empty
		Try
			cultureString = qryRENVATECLocalisation_GetCultureById_Scalar(cultureID, Nothing)
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		Return cultureString
	End Function

	Public Shared Function GetCultureIDByTitle(ByVal title As String) As Long?

        Dim result As Nullable(Of Long) = Nothing
		Try
            result = qryRENVATECLocalisation_GetCultureIDByTitle_Scalar(title, Nothing)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result

    End Function

	Public Shared Sub SwitchToStandardCulture()
		' Cultures registered through CultureAndRegionInfoBuilder report LCID 4096. Such a thread
		' is moved to the parent culture for both UI and formatting.
		If Threading.Thread.CurrentThread.CurrentCulture.LCID = 4096 Then
			Dim ParentCulture As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture.Parent
			Threading.Thread.CurrentThread.CurrentUICulture = ParentCulture
			Threading.Thread.CurrentThread.CurrentCulture = ParentCulture
		End If
	End Sub

	''' <summary>
	''' Sets up localisation for the specified culture code.
	''' If the culturecode specifies a custom culture, this will be registered
	''' as a one-off culture on the server, cloned off its region culture.
	''' </summary>
	Public Shared Sub SetupLocalisation(ByVal cultureName As String)

		If cultureName Is Nothing Then
			Return
		End If

		Dim parentCulture As String = GetLocalisationRegion(cultureName)
		If parentCulture Is Nothing Then
			Return
		End If

		If Not LocalisationIsCustom(cultureName) Then
			Return
		End If

		RegisterCustomCulture(cultureName, parentCulture)

	End Sub

	''' <summary>
	''' Registers a custom culture based on a parent culture
	''' </summary>
	''' <param name="cultureName">The name to give to the culture.  If cloned,
	'''     this can hold family names.</param>
	''' <param name="parentCultureName">The standard parent to clone off</param>
	''' <remarks>The culture and region values are fully cloned from the parent;
	''' the names are replaced with the custom culture name.
	'''  </remarks>
	Private Shared Sub RegisterCustomCulture(ByVal cultureName As String, ByVal parentCultureName As String)

		If parentCultureName Is Nothing Then
			' A null parent becomes "", the invariant culture. RegionInfo then throws for it, so
			' nothing is registered. The same happens for a neutral parent such as "fr", which has
			' no region.
			parentCultureName = ""
		End If

		Try

			Dim cari As CultureAndRegionInfoBuilder = New CultureAndRegionInfoBuilder(cultureName, CultureAndRegionModifiers.None)
            Dim parentCI As CultureInfo = New CultureInfo(parentCultureName)
            Dim parentRI As RegionInfo = New RegionInfo(parentCI.Name)

            cari.LoadDataFromCultureInfo(parentCI)
            cari.LoadDataFromRegionInfo(parentRI)
            ' Resource and culture fallback for the custom culture goes to this parent.
            cari.Parent = parentCI

			cari.CultureEnglishName = cultureName
			cari.CultureNativeName = cultureName
			cari.RegionEnglishName = cultureName & " region"
			cari.RegionNativeName = cultureName & " region"

			Try
				' Register throws if the name already exists. An earlier registration is removed
				' first, and failure to remove (e.g. none exists) is ignored.
				CultureAndRegionInfoBuilder.Unregister(cultureName)
            Catch ex As Exception
            End Try

            cari.Register()
        
        Catch ex As Exception
        End Try

    End Sub

	Public Shared Function LocalisationIsCustom(ByVal cultureCode As String) As Boolean

		Dim result As Boolean = False
		Try
			qryRENVATECLocalisation_IsCustom(cultureCode, result, Nothing, 0, False)
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		Return result

	End Function

	Public Shared Function GetSystemDefaultCulture() As String

		' Returned when the lookup fails and the policy does not rethrow.
		Dim defaultCulture As String = "en-AU"
		Try

            Dim cultureString As String = ServiceCache.GetSystemDefaultCulture("")

            If Not String.IsNullOrEmpty(cultureString) Then

                ' The cached string carries the "Culture:" prefix. An empty database result is
                ' cached as the bare prefix, so the stored value is never empty and the query runs
                ' at most once a day. Example: "Culture:fr-FR" gives "fr-FR".
                defaultCulture = cultureString.Substring("Culture:".Length)

            Else

                qryRENVATECLocalisation_GetSystemDefaultCulture(defaultCulture, Nothing, 0, False)

				cultureString = String.Format("{0}{1}", "Culture:", If(String.IsNullOrEmpty(defaultCulture), String.Empty, defaultCulture))

                ServiceCache.InsertSystemDefaultCulture(cultureString, Nothing, DateTime.UtcNow.AddDays(1), Cache.NoSlidingExpiration, "")

            End If

		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		Return defaultCulture

	End Function

	Public Shared Function ListForDisplay() As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListForDisplay("tbLocalisation", Nothing, Nothing, 0, False)
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try
		' Callers must handle Nothing for an empty or invalid result.
		If ServicesUtility.DataSetValid(DS) Then
			Return DS
		Else
            Return Nothing
        End If

    End Function

	Public Shared Function ListAll() As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListAll("tbLocalisation", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(DS) Then
            Return DS
        Else
            Return Nothing
        End If

    End Function

	Public Shared Function ListTitlesForDisplay() As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListTitlesForDisplay("tbLocalisation", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(DS) Then
            Return DS
        Else
            Return Nothing
        End If

    End Function

	Public Shared Function ListRegionsForDisplay() As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListRegionsForDisplay("tbLocalisation", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(DS) Then
            Return DS
        Else
            Return Nothing
        End If

    End Function

#Region "data-driven translation code - generation"

    Public Shared Function ListSectionsForDisplay() As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListSections("tbLocalisationData", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(DS) Then
            Return DS
        Else
            Return Nothing
        End If

    End Function

	Public Shared Function ListTypesBySectionsForDisplay(ByVal section As String) As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListTypesBySection(section, "tbLocalisationData", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(DS) Then
            Return DS
        Else
            Return Nothing
        End If

    End Function

	Public Shared Function ListSubsectionsBySectionAndTypeForDisplay(ByVal section As String, ByVal specialtype As Long) As DataSet
		Dim DS As DataSet = Nothing
		Try
            DS = qryRENVATECLocalisation_ListSubsectionsByTypeAndSection(section, specialtype, "tbLocalisationData", Nothing, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        If ServicesUtility.DataSetValid(DS) Then
            Return DS
        Else
            Return Nothing
        End If

    End Function

#End Region

    Public Shared Function GetParentLocalisation(ByVal culture As String) As String

        Dim parentLocalisation As String = Nothing
        Try
            qryRENVATECLocalisation_GetParentlocalisation(culture, parentLocalisation, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return parentLocalisation

    End Function

	''' <summary>
	''' Gets the parent identifier.
	''' </summary>
	''' <param name="culture">The culture.</param>
	''' <returns></returns>
	''' <remarks>Given a Localisation ID, determines who, if anyone is its parent.</remarks>
	''' <example></example>
	Public Shared Function GetLocalisationRegion(ByVal culture As String) As String

		Dim parentLocalisation As String = ""
		Try
			qryRENVATECLocalisation_GetLocalisationRegion(culture, parentLocalisation, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return parentLocalisation

	End Function

	''' <summary>
	''' Lists the localisation data for display ex.
	''' </summary>
	''' <param name="culture">The culture.</param>
	''' <param name="subsection">The subsection.</param>
	''' <param name="specialtype">The specialtype.</param>
	''' <returns></returns>
	''' <remarks>localisation defined for a particular subsection provides the fall back
	''' translations for its children. If the required localisation does not exist for
	''' Current Culture at the top level then the system will try to fall back to the
	''' default translation from a parent subsection including the default subsection.
	''' </remarks>
	''' <example></example>
	Public Shared Function ListLocalisationDataForDisplayEx(ByVal culture As String, ByVal subsection As String, ByVal specialtype As Long) As DataSet

		Dim DS As DataSet = Nothing
		Try
			DS = qryRENVATECLocalisation_GetSpecifiedLocalisationValuesSpecial(culture, subsection, specialtype, "tbLocalisationData", Nothing, Nothing, 0, False)
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		If Not ServicesUtility.DataSetValid(DS) Then Return Nothing

		Dim dt As DataTable = DS.Tables(0)

		' The column is added before the early return, so callers always find it. It stays DBNull
		' when the culture has no parent or the culture is "".
		dt.Columns.Add("InheritedValues", GetType(String)).AllowDBNull = True

		Dim parentLocalisation As String = GetParentLocalisation(culture)
		If parentLocalisation Is Nothing Or culture = "" Then Return DS

		Dim row As DataRow
		Dim CurrentCultureTranslation As String
		Dim i As Integer

		For i = 0 To dt.Rows.Count - 1
			row = dt.Rows(i)
			' Each row gets the parent culture's translation through the cached lookup. That
			' lookup applies the parent's own fallback and yields "" when nothing exists.
			CurrentCultureTranslation = GetTranslationSpecial(parentLocalisation, subsection, CStr(row("ResourceKey")), specialtype)
			row("InheritedValues") = CurrentCultureTranslation
		Next

		Return DS

	End Function

	Public Shared Sub SetLocalisationValue(ByVal cultureCode As String, ByVal section As String, ByVal resourceType As String, ByVal resourceKey As String, ByVal resourceValue As String, ByVal specialtype As Long)

		' The cache is cleared before the write, so the next lookup of any key reads from the
		' database.
		ClearResourceTranslationCache()

		Try
			qryRENVATECLocalisation_SetLocalisationValueSpecial(section, resourceType, cultureCode, resourceKey, resourceValue, specialtype, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

	Public Shared Sub SetLocalisationDataComment(ByVal resourceType As String, ByVal resourceKey As String, ByVal comment As String, ByVal specialtype As Long)

        Try
            qryRENVATECLocalisation_SetLocalisationCommentSpecial(resourceType, resourceKey, comment, specialtype, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Public Shared Sub SetLocalisationDataEditability(ByVal resourceType As String, ByVal resourceKey As String, ByVal editability As Boolean, ByVal specialtype As Long)

        Try
            qryRENVATECLocalisation_SetLocalisationEditabilitySpecial(resourceType, resourceKey, editability, specialtype, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Public Shared Function LocalisationHasNoChildren(ByVal localisationID As Long) As Boolean
        Dim hasNoChild As Boolean

        Try
            qryRENVATECLocalisation_HasNoChildren(localisationID, hasNoChild, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return hasNoChild
    End Function

    Public Shared Sub DeleteByLocalisationID(ByVal localisationID As Long)
        Try
            qryRENVATECLocalisation_Delete(localisationID, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
    End Sub

    Public Shared Function InsertCustomLocalisation(ByVal langName As String, ByVal langDescription As String, ByVal parent As Long, ByVal region As String) As Boolean
        Dim success As Boolean
        Try
            ' True only when the insert reports at least one row. False when the policy swallows
            ' an error.
            success = (qryRENVATECLocalisation_InsertCustom(langName, langDescription, parent, region, Nothing, 0, False) > 0)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return success
    End Function

    Public Shared Function LocalisationNameExists(ByVal langName As String) As Boolean
        Try
            Return ServicesUtility.DataSetHasRows(qryRENVATECLocalisation_GetLocalisationByCultureName(langName, "tbLocalisation", Nothing, Nothing, 0, False))
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        ' Also False when the policy swallows an error.
        Return False
    End Function

#Region "data-driven translations"

    ''' <summary>
    ''' Values run from 0 upwards and are sent to the database as type ids. Reordering or inserting
    ''' members changes which database row each one matches.
    ''' </summary>
    Public Enum LocalisationType
        TextTranslation = 0
        DropDownListTranslation
        FeeTranslation
        FeeDescriptionTranslation
        FeeTypeTranslation
        DropDownListGroupTranslation
        CalendarMonthTranslation
        MenuSectionTranslation
        MenuGroupTranslation
        MenuItemTranslation
        ReportFieldTranslation
        ReferenceDataTranslation
        DataDrivenMessages
    End Enum

    Public Shared Function DefaultSubsectionOfType(ByVal specialType As LocalisationType) As String

        Dim specialtypesDS As DataSet = qryRENVATECLocalisation_GetLocalisationTypeDetails(specialType, "tbLocalisationDataType", Nothing, Nothing, 0, False)
        ' An id with no row in tbLocalisationDataType is rejected here rather than returning
        ' Nothing.
        If Not ServicesUtility.DataSetHasRows(specialtypesDS) Then Throw New ArgumentException($"Value was {specialType})", NameOf(specialType))

        Dim specialTypeRow As DataRow = ServicesUtility.GetFirstRow(specialtypesDS)

        ' CStr throws InvalidCastException if DefaultSubsection is DBNull.
        Return CStr(specialTypeRow("DefaultSubsection"))

    End Function

    Public Shared Function DefaultSectionOfType(ByVal SpecialType As LocalisationType) As String

        Dim dsSpecialType As DataSet = qryRENVATECLocalisation_GetLocalisationTypeDetails(SpecialType, "tbLocalisationDataType", Nothing, Nothing, 0, False)
        If Not ServicesUtility.DataSetHasRows(dsSpecialType) Then _
                 Throw New System.Exception("LocalisationService.DefaultSectionOfType : invalid translation type ID!")

        Dim specialTypeRow As DataRow = ServicesUtility.GetFirstRow(dsSpecialType)

        Return CStr(specialTypeRow("DefaultSectionName"))

    End Function

    ''' <summary>
    ''' Gets a hashtable of (columnname, translation) for all resource keys it has found from a certain resourceType for a certain culture.
    ''' </summary>
    Public Shared Function GetTranslationDictionary(ByVal culture As String, ByVal subsection As String) As Hashtable

        Dim resourceDictionary As Hashtable = ServiceCache.GetResourceDictionary("")
        If resourceDictionary Is Nothing Then
            resourceDictionary = New Hashtable
            ServiceCache.InsertResourceDictionary(resourceDictionary, "")
        End If

        Dim resourceTypeDictionary As Hashtable

        Dim dictionaryKey As String
        If subsection Is Nothing Then
            dictionaryKey = culture
        Else
            dictionaryKey = culture & "|" & subsection
        End If
        ' Entries are keyed by culture alone or by "culture|subsection". An entry is stored before
        ' it is filled, so once it exists it is returned as is. That holds even if it came back
        ' empty because the query failed or returned no rows. The dictionary is shared by all
        ' requests, so it is read and written only under its lock.
        SyncLock resourceDictionary
            resourceTypeDictionary = CType(resourceDictionary(dictionaryKey), Hashtable)

            If resourceTypeDictionary Is Nothing Then
                resourceTypeDictionary = New Hashtable
                resourceDictionary(dictionaryKey) = resourceTypeDictionary
            Else
                Return resourceTypeDictionary
            End If
        End SyncLock

        Dim DS As DataSet = Nothing
        Try
            If subsection Is Nothing Then
                DS = qryRENVATECLocalisation_GetCultureLocalisationValues(culture, "tbLocalisationData", Nothing, Nothing, 0, False)
            Else
                DS = qryRENVATECLocalisation_GetSpecifiedLocalisationValues(culture, subsection, "tbLocalisationData", Nothing, Nothing, 0, False)
            End If
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        If Not ServicesUtility.DataSetValid(DS) Then Return resourceTypeDictionary

        Dim dt As DataTable = DS.Tables(0)

        Dim i As Integer
        Dim row As DataRow
        For i = 0 To dt.Rows.Count - 1
            row = dt.Rows(i)
            Try
                ' The subsection is passed as the resource type, so each value goes through the
                ' same cached lookup as GetTranslation. A missing key yields "" rather than
                ' Nothing.
                resourceTypeDictionary(row("ResourceKey")) = GetTranslation(culture, subsection, CStr(row("ResourceKey")))
            Catch ex As Exception
                If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw
                End If
            End Try
        Next

        Return resourceTypeDictionary

    End Function

    ''' <summary>
    ''' Uses the UI culture and special type 0. The default is returned and cached when no
    ''' translation exists.
    ''' </summary>
    Public Shared Function DataDrivenTranslation(ByVal resourceType As String, ByVal resourceKey As String, ByVal defaultValue As String) As String

        ' given a resource type, resource key and a default value, first check if the translation exists
        ' if so, return the translated value, and if not, return default value
        ' untranslated text will be displayed in the language of the 'default' given

        Return GetTranslationEx(Threading.Thread.CurrentThread.CurrentUICulture.Name, resourceType, resourceKey, defaultValue, 0)

    End Function

    ' if we need an English version ignoring the current setting, pass in an English culture code
    Public Shared Function DataDrivenTranslationForceCulture(ByVal resourceType As String, ByVal resourceKey As String, ByVal defaultValue As String, ByVal cultureCode As String) As String

        Return GetTranslationEx(cultureCode, resourceType, resourceKey, defaultValue, 0)

    End Function

    Public Shared Function GetTranslation(ByVal cultureCode As String, ByVal resourceType As String, ByVal resourceKey As String) As String

        Return GetTranslationEx(cultureCode, resourceType, resourceKey, Nothing, 0)
    End Function

    Public Shared Function GetTranslationGlobal(ByVal cultureCode As String, ByVal resourceType As String, ByVal resourceKey As String) As String

        Return GetTranslationEx(cultureCode, resourceType, resourceKey, Nothing, 0)

    End Function

    Public Shared Function GetTranslationSpecialCS(ByVal resourceType As String, ByVal resourceKey As String, ByVal specialType As LocalisationType) As String

        Return GetTranslationSpecial(Threading.Thread.CurrentThread.CurrentUICulture.Name, resourceType, resourceKey, specialType)

    End Function

    ''' <summary>
    ''' Gets the translation special by current culture and resource type and resource key and specifical translation type.
    ''' </summary>
    ''' <param name="resourceKey">Key of the resource.</param>
    ''' <param name="specialtype">The specialtype.</param>
    ''' <returns></returns>
    ''' <remarks>The user of this will provide resource key and specialtype. The system will then find the
    ''' resource type from the setup table and this resource type must be unique.</remarks>
    ''' <example></example>
    Public Shared Function GetTranslationSpecialCSART(ByVal resourceKey As String, ByVal specialtype As LocalisationType) As String

        Dim resourceType As String = DefaultSubsectionOfType(specialtype)
        If resourceType Is Nothing Then Throw New System.Exception("GetTranslationSpecialCSART : missing resourceType!")

        Return GetTranslationSpecial(Threading.Thread.CurrentThread.CurrentUICulture.Name, resourceType, resourceKey, specialtype)

    End Function

    Public Shared Function GetTranslationSpecial(ByVal cultureCode As String, ByVal resourceType As String, ByVal resourceKey As String, ByVal specialType As Long) As String

        Return GetTranslationEx(cultureCode, resourceType, resourceKey, Nothing, specialType)

    End Function

    Public Shared Function GetTranslationSpecialWithDefault(ByVal cultureCode As String, ByVal resourceType As String, ByVal resourceKey As String, ByVal specialType As Long, ByVal defaultValue As String) As String

        Return GetTranslationEx(cultureCode, resourceType, resourceKey, defaultValue, specialType)

    End Function

    Private Shared Function GetTranslationEx(ByVal cultureCode As String, ByVal resourceType As String, ByVal resourceKey As String, ByVal defaultDataDrivenValue As String, ByVal specialtype As Long) As String
        Dim translation As String = Nothing

        ' The cache table is shared by all requests and has no expiry. Entries stay until
        ' ClearResourceTranslationCache empties it or the cache drops it. Requests may write to it
        ' at the same time, so it is read and written only under its lock.
        Dim LocalisationCacheTable As Hashtable = ServiceCache.GetLocalisation("")
        If LocalisationCacheTable Is Nothing Then
            LocalisationCacheTable = New Hashtable
            ServiceCache.InsertLocalisation(LocalisationCacheTable, Nothing, Cache.NoAbsoluteExpiration, Cache.NoSlidingExpiration, "")
        End If

        'If we have already run this query against the db since the last update to the web site, 
        'get the value that it returned from the cache
        Dim keystringtocache As String = cultureCode & "|" & resourceType & "|" & resourceKey & "|" & specialtype
        SyncLock LocalisationCacheTable
            If LocalisationCacheTable.ContainsKey(keystringtocache) Then
                Return CStr(LocalisationCacheTable(keystringtocache))
            End If
        End SyncLock

        Try
            qryRENVATECLocalisation_GetTranslationSpecial(cultureCode, resourceType, resourceKey, specialtype, translation, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' A missing translation is cached as the caller's default, or as "" with one logged
        ' warning. This method therefore never returns Nothing, and a missing row is only queried
        ' once until the cache is cleared.
        If translation Is Nothing Then
            If defaultDataDrivenValue IsNot Nothing Then
                translation = defaultDataDrivenValue
            Else
                MxLogger.LogWarning(MxLogger.LogCategory.General, MxLogger.EventId.Warning, 0, "Localisation default missing", Nothing, "CultureCode: {0}, ResourceType: {1}, ResourceKey: {2}, SpecialType: {3}, DefaultDataDrivenValue is Nothing", cultureCode, resourceType, resourceKey, specialtype)
                translation = String.Empty 'This is to prevent future calls from being drilled through to the database.
            End If
		End If
		'Place the value received in the cache, and then return it.
		SyncLock LocalisationCacheTable
			LocalisationCacheTable(keystringtocache) = translation
		End SyncLock
        Return translation

    End Function

	''' <summary>
	''' Gets the translation defined at this level.
	''' </summary>
	''' <param name="cultureCode">The culture code.</param>
	''' <param name="subsection">The type of resource or (similar logical collection).</param>
	''' <param name="resourceKey">The resource key.</param>
	''' <param name="specialtype">The specialtype.</param>
	''' <returns>The translation, or nothing if the value is inherited.</returns>
	''' <example></example>
	Private Shared Function GetTranslationAtThisLevel(ByVal cultureCode As String, ByVal subsection As String, ByVal resourceKey As String, ByVal specialType As Long) As String

		' Not cached: each call queries the database. Nothing means no value is stored at this
		' level and the value is inherited.
		Dim translation As String = Nothing

		Try
			qryRENVATECLocalisation_GetTranslationSpecialThisLevel(cultureCode, subsection, resourceKey, specialType, translation, Nothing, 0, False)
		Catch ex As Exception
			If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
				Throw
			End If
		End Try

		Return translation

	End Function

	Private Shared Function GetInheritedTranslation(ByVal cultureCode As String, ByVal subsection As String, ByVal resourceKey As String, ByVal specialType As Long) As String

		' Returns Nothing only when the culture has no parent. A parent with no translation gives
		' "", because the cached lookup never returns Nothing.
		Dim parentLanguage As String = GetParentLocalisation(cultureCode)
		If parentLanguage Is Nothing Then Return Nothing

		'parentlanguage should inherit either parentlanguage or default
		Dim translation As String = Nothing
		translation = GetTranslationSpecial(parentLanguage, subsection, resourceKey, specialType)

		Return translation

	End Function

    ''' <summary>
    ''' Both caches are emptied so that lookups after an edit read from the database again. The
    ''' resource dictionary is only cleared when the translation cache exists.
    ''' </summary>
    Private Shared Sub ClearResourceTranslationCache()

        Dim DictionaryCacheTable As Hashtable = ServiceCache.GetLocalisation("")
        If DictionaryCacheTable IsNot Nothing Then
            SyncLock DictionaryCacheTable
                DictionaryCacheTable.Clear()
            End SyncLock

            Dim resourceDictionary As Hashtable = ServiceCache.GetResourceDictionary("")
            If resourceDictionary IsNot Nothing Then
                SyncLock resourceDictionary
                    resourceDictionary.Clear()
                End SyncLock
            End If
        End If

    End Sub

#Region "data-driven translation code - presentation"

    ' given a resource type and resource tag as well as a datagrid,
    ' localise its column headers and associated buttons
    ' (i) resourcetag defines the location of the text; and
    ' (ii) resourceType defines the class for the text[logical grouping of text strings, separation of concerns, different groups for different solutions]
    ' (iii) given a resource type and resource tag, finding all the translations will be a performance hit; maybe worth the performance
    ' (iv) this is why every Solution e.g. RMS should have their own resource type
    ' (vi) methods are called by each class; page to be localised calls the class to be localised using the class name as well
    <Obsolete("Use MxDataGrid")>
    Public Shared Sub LocaliseDataGridHeaders(ByVal resourceType As String, ByVal resourcetag As String, ByVal dg As DataGrid)

        Dim i As Integer
        For i = 0 To dg.Columns.Count - 1
            ' Keys look like "Grid1.DataGridHeader0". The existing header text is the fallback.
            dg.Columns(i).HeaderText = DataDrivenTranslation(resourceType, resourcetag & ".DataGridHeader" & i, dg.Columns(i).HeaderText)
        Next

    End Sub

#End Region

    ''''' popluating various datatables with localised data

    ''' <summary>
    ''' Adds the translation to table for developer's class.
    ''' </summary>
    ''' <param name="ds">The ds.</param>
    ''' <param name="defaultValueColumn">The defauld value column.</param>
    ''' <param name="translationTypeID">The translation type ID.</param>
    ''' <param name="prescribedSubsection">The prescribed subsection.</param>
    ''' <param name="resourceKeyColumn">The column to hold resource key.</param>
    ''' <param name="localisedValueColumnName">Name of the column to receive localised data.</param>
    ''' <remarks>
    ''' If people use this method to add translation to a dataset knowing Resource Key, the method will
    ''' modify the passed dataset by adding localised data into the supplied data table column and this
    ''' localised data table column name will be given by localisedValueColumnName variable. If no
    ''' translation is available for the given Resource Key and typeID then the value of the default
    ''' value column is used. A flag column marks the values that are inherited.
    ''' </remarks>
	Public Shared Sub AddTranslationToTable_EditorClass(ByVal ds As DataSet, ByVal defaultValueColumn As String, ByVal translationTypeID As LocalisationType, ByVal prescribedSubsection As String, ByVal resourceKeyColumn As String, ByVal localisedValueColumnName As String, ByVal cultureCode As String)

		' Targets the given culture and adds the "_Inherited" flag column, which editor screens
		' need.
		AddTranslationToTable(ds, defaultValueColumn, translationTypeID, Nothing, prescribedSubsection, resourceKeyColumn, localisedValueColumnName, cultureCode, True)

	End Sub

	''' <summary>
	''' Adds the simple translation to table.
	''' </summary>
	''' <param name="ds">The data set.</param>
	''' <param name="defaultValueColumn">The defauld value column.</param>
	''' <param name="translationTypeID">The translation type ID.</param>
	''' <param name="resourceKeyColumn">The resource key column.</param>
	''' <param name="localisedValueColumnName">Name of the localised value column.</param>
	''' <remarks>
	''' Translates into the current culture, using the default subsection of the translation type.
	''' The value in the default column is used when no translation is found.
	''' </remarks>
	Public Shared Sub AddSimpleTranslationToTable(ByVal ds As DataSet, ByVal defaultValueColumn As String, ByVal translationTypeID As LocalisationType, ByVal resourceKeyColumn As String, ByVal localisedValueColumnName As String)

		' Uses the UI culture and the type's default subsection, with no inherited flag.
		AddTranslationToTable(ds, defaultValueColumn, translationTypeID, Nothing, Nothing, resourceKeyColumn, localisedValueColumnName, Threading.Thread.CurrentThread.CurrentUICulture.Name, False)

	End Sub

	''' <summary>
	''' Adds the translation to table.
	''' </summary>
	''' <param name="ds">a dataset contains the data needed to be translated.</param>
	''' <param name="defaultValueColumn">the name of defaultValueColumn contains the default value.</param>
	''' <param name="translationTypeID">the data is translated or looked up at the level of a certain translation type.</param>
	''' <param name="subsectionColumn">the name of subsectionColumn,
	''' if the translation is at the level of subsection, the subsection will be provided in the DS[subsectionColumn].
	''' </param>
	''' <param name="prescribedSubsection">a prescribed subsection,
	''' if the translation is at the level of section(we do not provide a subsectionColumn in the DS), we need prescribedSubsection to get translation,
	''' and if we set a value to the prescribedSubsection, the value will be used;
	''' otherwise, DefaultSubsection specified in the tbLocalisationDataType will be used for translation.
	''' </param>
	''' <param name="resourceKeyColumn">the name of resourceKeyColumn storing the resourceKeys.</param>
	''' <param name="localisedValueColumnName">the name of localisedValueColumnName, the column is used to store the translations.</param>
	''' <param name="targetCultureCode">the target culture.</param>
	''' <remarks>this method provides the translations for a data set. If this is a user interface call,
	''' the translation is contextual to the current user; therefore, the targetCultureCode should be set to current user's CultureCode;
	''' in that case, the method may be invoked by:
	''' <code>
	'''Brinofen.Services.LocalisationService.AddSimpleTranslationToTable(DS, "ReportField", Brinofen.Services.LocalisationService.LocalisationType.ReportFieldTranslation, "ResourceKey", "ReportField_Localised")
	''' </code>
	'''</remarks>
	Public Shared Sub AddTranslationToTable(ByVal ds As DataSet, ByVal defaultValueColumn As String,
								ByVal translationTypeID As LocalisationType,
								ByVal subsectionColumn As String,
								ByVal prescribedSubsection As String,
								ByVal resourceKeyColumn As String,
								ByVal localisedValueColumnName As String,
								ByVal targetCultureCode As String,
								ByVal addInheritedTag As Boolean)

        ' The translation type must exist in tbLocalisationDataType, or an exception is thrown
        ' before the table is touched.
        Dim dsSpecialType As DataSet = qryRENVATECLocalisation_GetLocalisationTypeDetails(translationTypeID, "tbLocalisationDataType", Nothing, Nothing, 0, False)
		If Not ServicesUtility.DataSetHasRows(dsSpecialType) Then Throw New System.Exception("LocalisationService.AddTranslationToTable : invalid translation type ID!")

		Dim specialtype As DataRow = ServicesUtility.GetFirstRow(dsSpecialType)

		Dim resourceType As String = Nothing
		If subsectionColumn Is Nothing Then
			If prescribedSubsection IsNot Nothing Then
				resourceType = prescribedSubsection
			Else
				' Used only when neither a subsection column nor a prescribed subsection is given.
				' A DBNull value makes CStr throw.
				resourceType = CStr(specialtype("DefaultSubsection"))
			End If
			If resourceType Is Nothing Then Throw New System.Exception("LocalisationService.AddTranslationToTable : missing subsection info!")
		End If

		Dim table As DataTable = ds.Tables(0)
		' Only the first table is changed. Columns.Add throws DuplicateNameException if the column
		' already exists, so a table cannot be translated twice into the same column name.
		table.Columns.Add(localisedValueColumnName, System.Type.GetType("System.String")).AllowDBNull = True
		Dim parentFlagName As String = localisedValueColumnName & "_Inherited"
		If addInheritedTag Then
			table.Columns.Add(parentFlagName, System.Type.GetType("System.Boolean")).AllowDBNull = True
		End If

		Dim targetOwnTranslation As String 'Nothing when inheriting from a parent

		Dim i As Integer
		Dim row As DataRow
		Dim defaultValue As String
		Dim targetTranslation As String
		Dim targetSubsection As String
		For i = 0 To table.Rows.Count - 1
			row = table.Rows(i)
			targetTranslation = ""

			If subsectionColumn Is Nothing Then
				targetSubsection = resourceType
			Else
				targetSubsection = CStr(row(subsectionColumn))
			End If
			' A DBNull default becomes "". Untranslated rows then get "" and no missing-default
			' warning is logged.
			If row(defaultValueColumn) Is DBNull.Value Then
				defaultValue = ""
			Else
				defaultValue = CStr(row(defaultValueColumn))
			End If

			' If the policy swallows an error, the row keeps "" as its translation.
			Try
				targetTranslation = GetTranslationSpecialWithDefault(targetCultureCode, targetSubsection, CStr(row(resourceKeyColumn)), CInt(translationTypeID), defaultValue)
			Catch ex As Exception
				If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
					Throw
				End If
			End Try
			row(localisedValueColumnName) = targetTranslation

			If addInheritedTag Then
				' This is one extra, uncached query per row. The flag is True when the value comes
				' from a parent or the default.
				targetOwnTranslation = GetTranslationAtThisLevel(targetCultureCode, targetSubsection, CStr(row(resourceKeyColumn)), CInt(translationTypeID))
				row(parentFlagName) = (targetOwnTranslation Is Nothing)
			End If

		Next

	End Sub

#End Region

#Region "localisation utilities - presentation"
	''' <summary>
	''' Binds a dropdownlist to localisation titles
	''' </summary>
	''' <param name="localisationDDL">The dropdownlist to bind</param>
	''' <remarks>The dropdownlist must previously be created in the webpage code.  The selected
	'''          index is set to the current culture when it is in the list.
	''' </remarks>
	Public Shared Sub BindAvailableLocalisationsToDDL(ByVal localisationDDL As DropDownList)

		Dim localisationDS As DataSet = ListTitlesForDisplay()

		localisationDDL.DataTextField = "LongName"
		localisationDDL.DataValueField = "Title"
		localisationDDL.DataSource = localisationDS
		' If no item matches the current UI culture name, no item is chosen here. The first
		' matching value wins.
		localisationDDL.SelectedIndex = -1
		localisationDDL.DataBind()

		Dim culture As String = LocalisationService.GetCurrentCulture.Name
		Dim i As Integer
		For i = 0 To localisationDDL.Items.Count - 1
			If localisationDDL.Items(i).Value = culture Then
				localisationDDL.SelectedIndex = i
				Return
			End If
		Next

	End Sub

    Public Shared Sub AddTranslationToObject(ByVal candidate As Brinofen.BusinessObjects.ITranslatable, ByVal type As LocalisationType)

        ' The candidate's original value is the fallback and is cached with the key.
        candidate.TranslatedValue = GetTranslationSpecialWithDefault(Threading.Thread.CurrentThread.CurrentUICulture.Name, candidate.ResourceType, candidate.ResourceKey, type, candidate.OriginalValue)

    End Sub


	Public Shared Sub PopulateSingleLocalisationEditControls(ByVal specialtype As LocalisationType, ByVal resourceKey As String, ByVal resourceType As String, ByVal cultureCode As String, ByVal inheritedValueLabel As Label, ByVal inheritedDisplayTag As Label, ByVal thislevelTextbox As TextBox)

		Dim subsection As String = DefaultSubsectionOfType(specialtype)
		' DefaultSubsectionOfType throws rather than returning Nothing, so resourceType is only a
		' fallback in name.
		If subsection Is Nothing Then subsection = resourceType
		If subsection Is Nothing Then Throw New ArgumentException("PopulateSingleLocalisationEditControls : given resourcetype is null and the localisation type does not have a default resource type", "resourceType")

        'first try to get the best translation at this level
        Dim translationAtCurrentLevel As String = GetTranslationAtThisLevel(cultureCode, subsection, resourceKey, specialtype)
		If thislevelTextbox IsNot Nothing Then
			If translationAtCurrentLevel Is Nothing Then
				thislevelTextbox.Text = ""
			Else
				thislevelTextbox.Text = translationAtCurrentLevel
			End If
		End If
		If inheritedDisplayTag IsNot Nothing Then
			inheritedDisplayTag.Visible = (translationAtCurrentLevel Is Nothing)
		End If

        If inheritedValueLabel IsNot Nothing Then
            Dim inheritedTranslation As String = GetInheritedTranslation(cultureCode, subsection, resourceKey, specialtype)
            ' Nothing here only means the culture has no parent, so this is the base translation.
            If inheritedTranslation Is Nothing Then
                inheritedValueLabel.Text = "none : you are editing the base translation"
                inheritedValueLabel.Enabled = False
            Else
                inheritedValueLabel.Text = inheritedTranslation
                inheritedValueLabel.Enabled = True
            End If
        End If

    End Sub

	Public Shared Sub UpdateFromSingleLocalisationEditControls(ByVal specialtype As LocalisationType, ByVal section As String, ByVal resourceKey As String, ByVal resourceType As String, ByVal cultureCode As String, ByVal inheritedDisplayTag As Label, ByVal thislevelTextbox As TextBox)

		Dim translation As String = Nothing
		' An empty textbox is sent as Nothing, not as an empty string.
		If thislevelTextbox.Text <> "" Then
			translation = thislevelTextbox.Text
		End If

		Dim subsection As String = DefaultSubsectionOfType(specialtype)
		If subsection Is Nothing Then subsection = resourceType
		If subsection Is Nothing Then Throw New System.Exception("UpdateFromSingleLocalisationEditControls : missing resourceType!")

		Dim sectionName As String = DefaultSectionOfType(specialtype)
		If sectionName Is Nothing Then sectionName = section
		If sectionName Is Nothing Then Throw New System.Exception("UpdateFromSingleLocalisationEditControls : missing section name!")

		SetLocalisationValue(cultureCode, sectionName, subsection, resourceKey, translation, specialtype)
        ' The value is read back after the write, so the textbox and the inherited tag reflect
        ' what the database now holds.
        Dim translationAtCurrentLevel As String = GetTranslationAtThisLevel(cultureCode, subsection, resourceKey, specialtype)
        thislevelTextbox.Text = translationAtCurrentLevel
        If inheritedDisplayTag IsNot Nothing Then inheritedDisplayTag.Visible = (translationAtCurrentLevel Is Nothing)

    End Sub

    Public Shared Function InsertLocalisationByValue(ByVal cultureCode As String, ByVal defaultValue As String, ByVal localisedValue As String, ByVal section As String, ByVal resourceType As String, ByVal specialType As Long) As Integer

        ' -1 means the query did not complete and the policy swallowed the error.
        Dim result As Integer = -1
        Try
            result = qryRENVATECLocalisation_InsertByValue(cultureCode, defaultValue, localisedValue, section, resourceType, specialType, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
    End Function

    Public Shared Function UpdateLocalisationByValue(ByVal cultureCode As String, ByVal defaultValue As String, ByVal localisedValue As String, ByVal section As String, ByVal resourceType As String, ByVal specialType As Long) As Integer
        Dim result As Integer = -1
        Try
            result = qryRENVATECLocalisation_UpdateByValue(cultureCode, defaultValue, localisedValue, section, resourceType, specialType, Nothing, 0, False)
        Catch ex As Exception
            If Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try
        Return result
	End Function

	''' <summary>
	''' Return a date format string from the Current Threads CultureInfo.
	''' </summary>
	''' <remarks>
	''' Adjust for zh-cn.
	''' e.g. M/d/yyyy => MMM-dd-yyyy
	''' </remarks>
	Public Shared Function GetLocalisedDateFormat() As String

		' The pattern is read from the UI culture, but the zh-cn check below reads CurrentCulture.
		' Only "/" separators become "-". Examples: "M/d/yyyy" becomes "MMM-dd-yyyy", and
		' "dd.MM.yyyy" becomes "dd.MMM.yyyy".
		Dim dateFormat = CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern.Replace("/", "-")

		'2nd step, RegEx: Replace d (any run, e.g. dddddd) with dd. 
		'e.g. MM-dddddd-yyyy => MM-dd-yyyy
		dateFormat = Regex.Replace(dateFormat, "[d]+", "dd")

		'Last step, RegEx: Replace capital M (any run, e.g. MMMMMM) with MMM. 
		'e.g. MMMMMM-dd-yyyy => MMM-dd-yyyy
		dateFormat = Regex.Replace(dateFormat, "[M]+", "MMM")

		' zh-CN "yyyy/M/d" would become "yyyy-MMM-dd"; this turns it back to numeric months,
		' "yyyy-MM-dd".
		If CurrentThread.CurrentCulture.Name.ToLower = "zh-cn" Then
			dateFormat = dateFormat.Replace("MMM", "MM")
		End If

        Return dateFormat

    End Function

    Public Shared Function GetLocalisedDateTimeFormat() As String

        ' Always a 12-hour clock with an AM/PM designator, whatever the culture's own time
        ' pattern.
        Return GetLocalisedDateFormat() & " " & "hh:mm:ss tt"

    End Function

    Public Shared Function GetLocalisedDateTimeText(d As DateTime) As String

        ' Month names and AM/PM text come from the thread's CurrentCulture.
        Return d.ToString(GetLocalisedDateTimeFormat)

    End Function

    Public Shared Function GetLocalisedDateText(d As DateTime) As String

        Return d.ToString(GetLocalisedDateFormat)

    End Function

#End Region

End Class
