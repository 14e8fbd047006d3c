Imports System.Data.SqlClient

Namespace Global.Brinofen.Data

''' <summary>
''' Back-office data access: each member runs the stored procedure it is named after (less
''' _Reader/_Scalar) with the call's arguments as parameters.
''' </summary>
Public Module LocalisationData

    ''' <summary>
    ''' Deletes one localisation by ID and returns the Integer from DataUtility.ExecuteNonQuery as
    ''' it is. Pairing it with qryRENVATECLocalisation_HasNoChildren, in the same transaction, lets
    ''' a caller check for children before removing the row.
    ''' </summary>
    Public Function qryRENVATECLocalisation_Delete(ByVal localisationID As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_Delete", transaction, timeout, DataUtility.Parameter("@LocalisationID", localisationID))
    End Function

    ''' <summary>
    ''' Returns the single value that DataUtility.ExecuteScalar yields for
    ''' qryRENVATECLocalisation_GetCultureById. It comes back untyped as Object, so the caller must
    ''' convert it and handle the case where no value is found.
    ''' </summary>
    Public Function qryRENVATECLocalisation_GetCultureById_Scalar(ByVal cultureID As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECLocalisation_GetCultureById", transaction, DataUtility.Parameter("@CultureID", cultureID))
    End Function

    ''' <summary>
    ''' Reverse lookup: resolves a culture ID from a title. It is returned as an untyped Object in
    ''' the same way as the lookup by ID.
    ''' </summary>
    Public Function qryRENVATECLocalisation_GetCultureIDByTitle_Scalar(ByVal title As Object, Optional ByVal transaction As SqlTransaction = Nothing) As Object
        Return DataUtility.ExecuteScalar("qryRENVATECLocalisation_GetCultureIDByTitle", transaction, DataUtility.Parameter("@Title", title))
    End Function

    ''' <summary>
    ''' Fills a DataSet with the localisation values for one culture. tableName, dataSet, timeout
    ''' and fillPrimaryKey pass straight to DataUtility.FillDataSet, with "table0" as the default
    ''' table name.
    ''' </summary>
    Public Function qryRENVATECLocalisation_GetCultureLocalisationValues(ByVal culture As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_GetCultureLocalisationValues", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Culture", culture))
    End Function

    Public Function qryRENVATECLocalisation_GetLocalisationByCultureName(ByVal langName As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_GetLocalisationByCultureName", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@LangName", langName))
    End Function

    Public Function qryRENVATECLocalisation_GetLocalisationRegion(ByVal culture As Object, ByRef parentLocalisation As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        ' The output SqlParameter is built from the name and the caller's current value before
        ' execution. Keeping it in a local lets the same object be read again after the call.
        Dim parentLocalisationParameter As SqlParameter = DataUtility.OutputParameter("@ParentLocalisation", parentLocalisation)
        ' The output parameter travels in the same parameter list as @Culture, so the procedure
        ' writes its value into that SqlParameter object while it runs.
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_GetLocalisationRegion", transaction, timeout, DataUtility.Parameter("@Culture", culture), parentLocalisationParameter)
        ' This read must come after ExecuteNonQuery, because an ADO.NET output parameter only
        ' carries the procedure's value once the command has run. Moving it earlier would leave
        ' parentLocalisation without the procedure's result.
        DataUtility.ReadOutput(parentLocalisationParameter, parentLocalisation)
        Return executed
    End Function

    Public Function qryRENVATECLocalisation_GetLocalisationTypeDetails(ByVal specialType As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_GetLocalisationTypeDetails", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@SpecialType", specialType))
    End Function

    Public Function qryRENVATECLocalisation_GetParentlocalisation(ByVal culture As Object, ByRef parentLocalisation As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim parentLocalisationParameter As SqlParameter = DataUtility.OutputParameter("@ParentLocalisation", parentLocalisation)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_GetParentlocalisation", transaction, timeout, DataUtility.Parameter("@Culture", culture), parentLocalisationParameter)
        DataUtility.ReadOutput(parentLocalisationParameter, parentLocalisation)
        Return executed
    End Function

    Public Function qryRENVATECLocalisation_GetSpecifiedLocalisationValues(ByVal culture As Object, ByVal subsection As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_GetSpecifiedLocalisationValues", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Culture", culture), DataUtility.Parameter("@Subsection", subsection))
    End Function

    Public Function qryRENVATECLocalisation_GetSpecifiedLocalisationValuesSpecial(ByVal culture As Object, ByVal subsection As Object, ByVal specialtype As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_GetSpecifiedLocalisationValuesSpecial", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Culture", culture), DataUtility.Parameter("@Subsection", subsection), DataUtility.Parameter("@Specialtype", specialtype))
    End Function

    Public Function qryRENVATECLocalisation_GetSystemDefaultCulture(ByRef defaultCulture As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim defaultCultureParameter As SqlParameter = DataUtility.OutputParameter("@DefaultCulture", defaultCulture)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_GetSystemDefaultCulture", transaction, timeout, defaultCultureParameter)
        DataUtility.ReadOutput(defaultCultureParameter, defaultCulture)
        Return executed
    End Function

    Public Function qryRENVATECLocalisation_GetTranslationSpecial(ByVal cultureCode As Object, ByVal resourceType As Object, ByVal resourceKey As Object, ByVal specialtype As Object, ByRef translation As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim translationParameter As SqlParameter = DataUtility.OutputParameter("@Translation", translation)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_GetTranslationSpecial", transaction, timeout, DataUtility.Parameter("@CultureCode", cultureCode), DataUtility.Parameter("@ResourceType", resourceType), DataUtility.Parameter("@ResourceKey", resourceKey), DataUtility.Parameter("@Specialtype", specialtype), translationParameter)
        DataUtility.ReadOutput(translationParameter, translation)
        Return executed
    End Function

    Public Function qryRENVATECLocalisation_GetTranslationSpecialThisLevel(ByVal cultureCode As Object, ByVal subsection As Object, ByVal resourceKey As Object, ByVal specialType As Object, ByRef translation As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim translationParameter As SqlParameter = DataUtility.OutputParameter("@Translation", translation)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_GetTranslationSpecialThisLevel", transaction, timeout, DataUtility.Parameter("@CultureCode", cultureCode), DataUtility.Parameter("@Subsection", subsection), DataUtility.Parameter("@ResourceKey", resourceKey), DataUtility.Parameter("@SpecialType", specialType), translationParameter)
        DataUtility.ReadOutput(translationParameter, translation)
        Return executed
    End Function

    Public Function qryRENVATECLocalisation_HasNoChildren(ByVal localisationID As Object, ByRef hasNoChild As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim hasNoChildParameter As SqlParameter = DataUtility.OutputParameter("@HasNoChild", hasNoChild)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_HasNoChildren", transaction, timeout, DataUtility.Parameter("@LocalisationID", localisationID), hasNoChildParameter)
        DataUtility.ReadOutput(hasNoChildParameter, hasNoChild)
        Return executed
    End Function

    Public Function qryRENVATECLocalisation_InsertByValue(ByVal cultureCode As Object, ByVal defaultValue As Object, ByVal localisedValue As Object, ByVal section As Object, ByVal resourceType As Object, ByVal specialType As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_InsertByValue", transaction, timeout, DataUtility.Parameter("@CultureCode", cultureCode), DataUtility.Parameter("@Default", defaultValue), DataUtility.Parameter("@Localised", localisedValue), DataUtility.Parameter("@Section", section), DataUtility.Parameter("@ResourceType", resourceType), DataUtility.Parameter("@SpecialType", specialType))
    End Function

    Public Function qryRENVATECLocalisation_InsertCustom(ByVal langName As Object, ByVal langDescription As Object, ByVal parent As Object, ByVal region As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_InsertCustom", transaction, timeout, DataUtility.Parameter("@LangName", langName), DataUtility.Parameter("@LangDescription", langDescription), DataUtility.Parameter("@Parent", parent), DataUtility.Parameter("@Region", region))
    End Function

    Public Function qryRENVATECLocalisation_IsCustom(ByVal cultureCode As Object, ByRef result As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Dim resultParameter As SqlParameter = DataUtility.OutputParameter("@Result", result)
        Dim executed As Integer = DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_IsCustom", transaction, timeout, DataUtility.Parameter("@CultureCode", cultureCode), resultParameter)
        DataUtility.ReadOutput(resultParameter, result)
        Return executed
    End Function

    ''' <summary>
    ''' Fills a DataSet with every localisation row, using the shared FillDataSet pass-through and
    ''' no procedure parameters.
    ''' </summary>
    Public Function qryRENVATECLocalisation_ListAll(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListAll", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Parameterless DataSet fill from qryRENVATECLocalisation_ListForDisplay.
    ''' </summary>
    Public Function qryRENVATECLocalisation_ListForDisplay(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListForDisplay", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Parameterless DataSet fill from qryRENVATECLocalisation_ListRegionsForDisplay.
    ''' </summary>
    Public Function qryRENVATECLocalisation_ListRegionsForDisplay(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListRegionsForDisplay", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Parameterless DataSet fill that lists sections. Its rows can supply the section argument for
    ''' qryRENVATECLocalisation_ListTypesBySection and
    ''' qryRENVATECLocalisation_ListSubsectionsByTypeAndSection.
    ''' </summary>
    Public Function qryRENVATECLocalisation_ListSections(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListSections", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    ''' <summary>
    ''' Fills a DataSet with the subsections for one section and special type. Note that the
    ''' arguments come in section-then-type order, the reverse of the method name.
    ''' </summary>
    Public Function qryRENVATECLocalisation_ListSubsectionsByTypeAndSection(ByVal section As Object, ByVal specialtype As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListSubsectionsByTypeAndSection", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Section", section), DataUtility.Parameter("@Specialtype", specialtype))
    End Function

    ''' <summary>
    ''' Parameterless DataSet fill from qryRENVATECLocalisation_ListTitlesForDisplay.
    ''' </summary>
    Public Function qryRENVATECLocalisation_ListTitlesForDisplay(Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListTitlesForDisplay", tableName, dataSet, transaction, timeout, fillPrimaryKey)
    End Function

    Public Function qryRENVATECLocalisation_ListTypesBySection(ByVal section As Object, Optional ByVal tableName As String = "table0", Optional ByVal dataSet As DataSet = Nothing, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal fillPrimaryKey As Boolean = False) As DataSet
        Return DataUtility.FillDataSet("qryRENVATECLocalisation_ListTypesBySection", tableName, dataSet, transaction, timeout, fillPrimaryKey, DataUtility.Parameter("@Section", section))
    End Function

    ''' <summary>
    ''' Sets the comment on a resource, identified by resource type, resource key and special type.
    ''' No culture is passed, so the change is not tied to any one culture.
    ''' </summary>
    Public Function qryRENVATECLocalisation_SetLocalisationCommentSpecial(ByVal resourceType As Object, ByVal resourceKey As Object, ByVal comment As Object, ByVal specialtype As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_SetLocalisationCommentSpecial", transaction, timeout, DataUtility.Parameter("@ResourceType", resourceType), DataUtility.Parameter("@ResourceKey", resourceKey), DataUtility.Parameter("@Comment", comment), DataUtility.Parameter("@Specialtype", specialtype))
    End Function

    Public Function qryRENVATECLocalisation_SetLocalisationEditabilitySpecial(ByVal resourceType As Object, ByVal resourceKey As Object, ByVal editability As Object, ByVal specialtype As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_SetLocalisationEditabilitySpecial", transaction, timeout, DataUtility.Parameter("@ResourceType", resourceType), DataUtility.Parameter("@ResourceKey", resourceKey), DataUtility.Parameter("@Editability", editability), DataUtility.Parameter("@Specialtype", specialtype))
    End Function

    Public Function qryRENVATECLocalisation_SetLocalisationValueSpecial(ByVal section As Object, ByVal resourceType As Object, ByVal cultureCode As Object, ByVal resourceKey As Object, ByVal resourceValue As Object, ByVal specialtype As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_SetLocalisationValueSpecial", transaction, timeout, DataUtility.Parameter("@Section", section), DataUtility.Parameter("@ResourceType", resourceType), DataUtility.Parameter("@CultureCode", cultureCode), DataUtility.Parameter("@ResourceKey", resourceKey), DataUtility.Parameter("@Resource", resourceValue), DataUtility.Parameter("@Specialtype", specialtype))
    End Function

    Public Function qryRENVATECLocalisation_UpdateByValue(ByVal cultureCode As Object, ByVal defaultValue As Object, ByVal localisedValue As Object, ByVal section As Object, ByVal resourceType As Object, ByVal specialType As Object, Optional ByVal transaction As SqlTransaction = Nothing, Optional ByVal timeout As Integer = 0, Optional ByVal reserved As Boolean = False) As Integer
        Return DataUtility.ExecuteNonQuery("qryRENVATECLocalisation_UpdateByValue", transaction, timeout, DataUtility.Parameter("@CultureCode", cultureCode), DataUtility.Parameter("@Default", defaultValue), DataUtility.Parameter("@Localised", localisedValue), DataUtility.Parameter("@Section", section), DataUtility.Parameter("@ResourceType", resourceType), DataUtility.Parameter("@SpecialType", specialType))
    End Function

    ''' <summary>
    ''' Returns an unread reader of currency information for one currency code. The caller must read
    ''' it and dispose it.
    ''' </summary>
    Public Function qryRENVATECRegional_FindCurrencyInfoByCurrencyCode_Reader(ByVal currencyCode As Object, Optional ByVal transaction As SqlTransaction = Nothing) As IDataReader
        Return DataUtility.ExecuteReader("qryRENVATECRegional_FindCurrencyInfoByCurrencyCode", transaction, DataUtility.Parameter("@CurrencyCode", currencyCode))
    End Function

End Module

End Namespace
