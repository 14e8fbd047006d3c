' Reads pending change rows from the raw_material_xml, inv_dept_xml, inv_class_xml and
' menu_item_xml tables and shapes them into datasets whose column aliases name the fields the
' update consumer expects. Each class follows the same sequence: construct it with an entity ID,
' call GetData to build a select statement and run it through Helper.SqlCommand_List, read
' ItemCount and Data, then call SaveResult to pass that same dataset, the change table name and
' its uid key column to Helper.UpdateResult. Every query selects only change rows whose
' update_status is 0 and left joins them to the master table, so a change row still appears when
' its master row is absent. The dept_type constants 1 and 2 divide the shared inv_dept tables
' between InventoryItemGroup and SalesItemDepartment, and InventoryItemSubGroup reuses
' InventoryItemGroup's value.
Imports Brinofen.Services.LiveLink
Imports Brinofen.POS.Common
Imports System.Text
Imports Brinofen.POS.Compris.Common

Namespace MxCompris.Updates

    ''' <summary>
    ''' Holds one dataset of pending raw-material changes; _updateData stays Nothing until GetData
    ''' runs, and SaveResult reuses the same instance so the uid values it passes on are the ones
    ''' that were read.
    ''' </summary>
    Public Class InventoryItem
        Implements IDataUpdate

        ''' <summary>
        ''' Copied into every result row as the literal EntityID column; it is never used to filter
        ''' which rows are read.
        ''' </summary>
        Private _entityID As Long
        Private _updateData As DataSet

        Public ReadOnly Property Type As UpdateType
            Get
                Return UpdateType.InventoryItem
            End Get
        End Property

        ''' <summary>
        ''' Returns 0 before GetData has run; afterwards it counts rows in the first table, which
        ''' GetData has confirmed exists before it reports success.
        ''' </summary>
        Public ReadOnly Property ItemCount As Integer
            Get
                If _updateData Is Nothing Then
                    Return (0)
                End If

                Return (_updateData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property Data As DataSet
            Get
                Return (_updateData)
            End Get
        End Property

        Public Sub New(ByVal entityID As Long)
            _entityID = entityID
            _updateData = Nothing
        End Sub

        Public Function GetData() As Boolean Implements IDataUpdate.GetData
            Dim cmd As StringBuilder = New StringBuilder(1024)
            Dim errorString As String = String.Empty

            cmd.AppendLine("select ")
            ' The Long is written into the SQL as a numeric literal, so entityID 42 produces the
            ' line "  42 as [EntityID]" followed by CRLF, and every later column line begins with
            ' a comma to extend this list.
            cmd.AppendFormat("  {0} as [EntityID]{1}", _entityID, vbCrLf)
            'Values available from RAW_MATERIAL_XML
            cmd.AppendLine(",	action.store_id as [StoreNumber]")
            cmd.AppendLine(",	raw_material.stock_code as [Name]")
            cmd.AppendLine(",	raw_material.name as [Description]")
            cmd.AppendLine(",	raw_material.sort_seq as [SortOrder]")
            cmd.AppendLine(",   raw_material.inv_active as [StockCount]")
            cmd.AppendLine(",   raw_material.order_active as [Order]")
            cmd.AppendLine(",   raw_material.allow_waste as [Waste]")
            ' When the material has no rm_unit row with unit_type 1, or that unit has no inv_unit
            ' match, the left joins yield NULL and ISNULL substitutes 'Each'.
            cmd.AppendLine(",   ISNULL(inv_unit.Name,'Each') as [InventoryUnit]")
            cmd.AppendLine(",   ISNULL(inv_unit.Name,'Each') as [OrderUnit]")
            cmd.AppendLine(",	action.rm_id as [ExternalID]")
            cmd.AppendLine(",	raw_material.dept_id as [ExternalGroupID]")
            cmd.AppendLine(",	raw_material.class_id [ExternalSubGroupID]")
            ' InUse is 0 for any 'D' operation; otherwise it is 0 only when raw_material.status is
            ' exactly 0. A status of 3 gives 1, and a missing raw_material row (NULL status) also
            ' falls through to the else branch and gives 1, because NULL never matches 0.
            cmd.AppendLine(",	(case action.operation when 'D' then 0 else (case raw_material.status when 0 then 0 else 1 end) end) as [InUse]")
            cmd.AppendLine(",	action.operation as [Operation]")
            'add additional fields needed for update process (Helper.UpdateResult)
            cmd.AppendLine(",	action.rm_id ")
            cmd.AppendLine(",	action.update_status ")
            cmd.AppendLine(",	action.uid ")
            cmd.AppendLine(",	raw_material.short_name ")
            cmd.AppendLine(",	raw_material.stock_code ")
            cmd.AppendLine(",	raw_material.account_no ")
            cmd.AppendLine(",	raw_material.min_qty ")
            cmd.AppendLine(",	raw_material.opt_qty ")
            cmd.AppendLine(",	raw_material.max_qty ")
            cmd.AppendLine(",	raw_material.edit_date ")
            cmd.AppendLine(",	raw_material.edit_time ")
            cmd.AppendLine("from ")
            ' The nolock hint lets these reads proceed without taking shared locks, so rows that
            ' other sessions are still writing may be included.
            cmd.AppendLine("	raw_material_xml [action] with (nolock) ")
            cmd.AppendLine("left join raw_material with (nolock) ")
            cmd.AppendLine("on	[action].rm_id=raw_material.rm_id ")
            'Get InventoryUnit and OrderUnit as these are shared properties in Compris object model.
            cmd.AppendLine("left join rm_unit with (nolock) ")
            ' The join on rm_id with unit_type 1 yields one output row for each matching rm_unit
            ' row, so the result has one row per change row only when each material has at most
            ' one such unit.
            cmd.AppendLine("on	rm_unit.rm_id=raw_material.rm_id ")
            cmd.AppendLine("and	rm_unit.unit_type=1 ")
            cmd.AppendLine("left join inv_unit with (nolock) ")
            cmd.AppendLine("on	inv_unit.unit_id=rm_unit.unit_id ")
            cmd.AppendLine("where ")
            ' Only change rows with update_status 0 are selected, and ordering by uid returns them
            ' in uid sequence, so several changes to the same rm_id arrive in the order of their
            ' uid values.
            cmd.AppendFormat("	action.update_status={0} {1}", 0, vbCrLf)
            cmd.AppendLine("order by ")
            cmd.AppendLine("	action.uid ")

            ' Me.Type.ToString() passes the enum name, here "InventoryItem", as the second
            ' argument; a False return ends the method after errorString is logged.
            If Helper.SqlCommand_List(cmd.ToString(), Me.Type.ToString(), errorString, _updateData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting RAW_MATERIAL details. Error: {0}", errorString)
                Return (False)
            End If

            ' Even after a successful call, the result is rejected when the dataset is Nothing or
            ' has no tables, which is what lets ItemCount index Tables(0). A table with zero rows
            ' still returns True.
            If _updateData Is Nothing OrElse _updateData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to RAW_MATERIAL table returned an invalid dataset")
                Return (False)
            End If

            Return (True)
        End Function

        ''' <summary>
        ''' Passes the dataset read by GetData to Helper.UpdateResult with the change table name;
        ''' the key column name "uid" matches the action.uid column the query selects.
        ''' </summary>
        Public Function SaveResult(status As UpdateStatus) As Boolean Implements IDataUpdate.SaveResult
            Return (Helper.UpdateResult(_updateData, "raw_material_xml", "uid", status))
        End Function
    End Class

    ''' <summary>
    ''' Reads pending inv_dept_xml changes restricted to dept_type 1; the constant also reaches
    ''' InventoryItemSubGroup through the shared DepartmentTypeID property.
    ''' </summary>
    Public Class InventoryItemGroup
        Implements IDataUpdate

        Private Const _inventoryItemDeptTypeID As Integer = 1

        Private _entityID As Long
        Private _updateData As DataSet

        Public ReadOnly Property Type As UpdateType
            Get
                Return UpdateType.InventoryItemGroup
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                If _updateData Is Nothing Then
                    Return (0)
                End If

                Return (_updateData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property Data As DataSet
            Get
                Return (_updateData)
            End Get
        End Property

        ''' <summary>
        ''' Shared, so InventoryItemSubGroup can filter its class join by the same dept_type without
        ''' creating an instance.
        ''' </summary>
        Public Shared ReadOnly Property DepartmentTypeID As Integer
            Get
                Return (_inventoryItemDeptTypeID)
            End Get
        End Property

        Public Sub New(ByVal entityID As Long)
            _entityID = entityID
            _updateData = Nothing
        End Sub

        Public Function GetData() As Boolean Implements IDataUpdate.GetData
            Dim cmd As StringBuilder = New StringBuilder(1024)
            Dim errorString As String = String.Empty

            cmd.AppendLine("select ")
            cmd.AppendFormat("  {0} as [EntityID]{1}", _entityID, vbCrLf)
            'Values available from INV_DEPT_XML
            cmd.AppendLine(",	action.store_id as [StoreNumber]")
            cmd.AppendLine(",	inv_dept.name as [Name]")
            cmd.AppendLine(",	inv_dept.short_name as [Description]")
            cmd.AppendLine(",	action.dept_id as [ExternalID]")
            ' Status depends only on the operation: 'D' gives 0 and any other code gives 1,
            ' whatever inv_dept.status holds; that column is selected separately further down.
            cmd.AppendLine(",	(case action.operation when 'D' then 0 else 1 end) as [Status]")
            cmd.AppendLine(",	action.operation as [Operation]")
            'add additional fields needed for update process (Helper.UpdateResult)
            cmd.AppendLine(",	action.uid ")
            cmd.AppendLine(",	action.update_status ")
            cmd.AppendLine(",	inv_dept.dept_code ")
            cmd.AppendLine(",	inv_dept.status ")
            cmd.AppendLine(",	inv_dept.edit_date ")
            cmd.AppendLine(",	inv_dept.edit_time ")
            cmd.AppendLine("from ")
            cmd.AppendLine("	inv_dept_xml [action] with (nolock) ")
            cmd.AppendLine("left join inv_dept with (nolock) ")
            cmd.AppendLine("on	inv_dept.dept_id=action.dept_id ")
            ' Placing the dept_type test in the ON clause keeps the change row even when the
            ' matching inv_dept row has another type. For example, a type-1 change for dept_id 5
            ' whose inv_dept row has dept_type 2 is still returned, with Name and Description
            ' NULL.
            cmd.AppendFormat("and	inv_dept.dept_type={0} {1}", _inventoryItemDeptTypeID, vbCrLf)
            ' This query has no order by, so rows come back in whatever order the server returns
            ' them.
            cmd.AppendLine("where ")
            ' This WHERE test on action.dept_type is what limits results to type-1 change rows;
            ' type-2 rows from the same table are the ones SalesItemDepartment reads.
            cmd.AppendFormat("      action.dept_type={0} {1}", _inventoryItemDeptTypeID, vbCrLf)
            cmd.AppendFormat("and   action.update_status={0} {1}", 0, vbCrLf)

            If Helper.SqlCommand_List(cmd.ToString(), Me.Type.ToString(), errorString, _updateData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting INV_DEPT details for inventory item department. Error: {0}", errorString)
                Return (False)
            End If

            If _updateData Is Nothing OrElse _updateData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to INV_DEPT table for inventory item department returned an invalid dataset")
                Return (False)
            End If

            Return (True)
        End Function

        Public Function SaveResult(status As UpdateStatus) As Boolean Implements IDataUpdate.SaveResult
            Return (Helper.UpdateResult(_updateData, "inv_dept_xml", "uid", status))
        End Function
    End Class

    ''' <summary>
    ''' Reads pending inv_class_xml changes and attaches class details only for classes whose
    ''' department carries the dept_type used by InventoryItemGroup.
    ''' </summary>
    Public Class InventoryItemSubGroup
        Implements IDataUpdate

        Private _entityID As Long
        Private _updateData As DataSet

        Public ReadOnly Property Type As UpdateType
            Get
                Return UpdateType.InventoryItemSubGroup
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                If _updateData Is Nothing Then
                    Return (0)
                End If

                Return (_updateData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property Data As DataSet
            Get
                Return (_updateData)
            End Get
        End Property

        Public Sub New(ByVal entityID As Long)
            _entityID = entityID
            _updateData = Nothing
        End Sub

        Public Function GetData() As Boolean Implements IDataUpdate.GetData
            Dim cmd As StringBuilder = New StringBuilder(1024)
            Dim errorString As String = String.Empty

            cmd.AppendLine("select ")
            cmd.AppendFormat("  {0} as [EntityID]{1}", _entityID, vbCrLf)
            'Values available from INV_CLASS_XML
            cmd.AppendLine(",	action.store_id as [StoreNumber]")
            cmd.AppendLine(",	inv_class.short_name as [Name]")
            cmd.AppendLine(",	inv_class.name as [Description]")
            cmd.AppendLine(",	action.class_id as [ExternalID]")
            cmd.AppendLine(",	inv_class.dept_id as [ExternalGroupID]")
            ' As with the group query, Status comes from the operation alone, while
            ' inv_class.status is returned as a separate raw column.
            cmd.AppendLine(",	(case action.operation when 'D' then 0 else 1 end) as [Status]")
            cmd.AppendLine(",	action.operation as [Operation]")
            'add additional fields needed for update process (Helper.UpdateResult)
            cmd.AppendLine(",	action.uid ")
            cmd.AppendLine(",	action.update_status ")
            cmd.AppendLine(",	inv_class.status ")
            cmd.AppendLine(",	inv_class.class_code ")
            cmd.AppendLine(",	inv_class.edit_date ")
            cmd.AppendLine(",	inv_class.edit_time ")
            cmd.AppendLine("from ")
            cmd.AppendLine("	inv_class_xml [action] with (nolock) ")
            cmd.AppendLine("left join ")
            ' The derived table inner joins inv_class to inv_dept and keeps only classes whose
            ' department has the type from InventoryItemGroup.DepartmentTypeID (1). The outer left
            ' join then keeps every pending class change, so a change for a class under a type-2
            ' department is returned with NULL Name, Description and ExternalGroupID.
            cmd.AppendLine("( ")
            cmd.AppendLine("	select ")
            cmd.AppendLine("		inv_class.class_id ")
            cmd.AppendLine("	,	inv_class.dept_id ")
            cmd.AppendLine("	,	inv_class.short_name ")
            cmd.AppendLine("	,	inv_class.name ")
            cmd.AppendLine("	,	inv_class.class_code ")
            cmd.AppendLine("	,	inv_class.status ")
            cmd.AppendLine("	,	inv_class.edit_date ")
            cmd.AppendLine("	,	inv_class.edit_time ")
            cmd.AppendLine("	from ")
            cmd.AppendLine("		inv_class with (nolock) ")
            cmd.AppendLine("	join inv_dept with (nolock) ")
            cmd.AppendLine("	on	inv_class.dept_id=inv_dept.dept_id ")
            cmd.AppendFormat("	and	inv_dept.dept_type={0} {1}", InventoryItemGroup.DepartmentTypeID, vbCrLf)
            ' Aliasing the derived table as inv_class lets the outer select and the ON clause
            ' refer to inv_class columns exactly as if the base table were joined directly.
            cmd.AppendLine(") inv_class ")
            cmd.AppendLine("on	inv_class.class_id=action.class_id ")
            cmd.AppendLine("where ")
            cmd.AppendFormat("  action.update_status={0} {1}", 0, vbCrLf)

            If Helper.SqlCommand_List(cmd.ToString(), Me.Type.ToString(), errorString, _updateData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting INV_CLASS details for inventory item category. Error: {0}", errorString)
                Return (False)
            End If

            If _updateData Is Nothing OrElse _updateData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to INV_CLASS table for inventory item category returned an invalid dataset")
                Return (False)
            End If

            Return (True)
        End Function

        Public Function SaveResult(status As UpdateStatus) As Boolean Implements IDataUpdate.SaveResult
            Return (Helper.UpdateResult(_updateData, "inv_class_xml", "uid", status))
        End Function
    End Class

    ''' <summary>
    ''' Reads pending menu_item_xml changes into one dataset; it follows the same GetData,
    ''' ItemCount, Data and SaveResult sequence as InventoryItem.
    ''' </summary>
    Public Class SalesItem
        Implements IDataUpdate

        Private _entityID As Long
        Private _updateData As DataSet

        Public ReadOnly Property Type As UpdateType
            Get
                Return UpdateType.SalesItem
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                If _updateData Is Nothing Then
                    Return (0)
                End If

                Return (_updateData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property Data As DataSet
            Get
                Return (_updateData)
            End Get
        End Property

        Public Sub New(ByVal entityID As Long)
            _entityID = entityID
            _updateData = Nothing
        End Sub

        Public Function GetData() As Boolean Implements IDataUpdate.GetData
            Dim cmd As StringBuilder = New StringBuilder(1024)
            Dim errorString As String = String.Empty

            cmd.AppendLine("select ")
            cmd.AppendFormat("  {0} as [EntityID]{1}", _entityID, vbCrLf)
            'Values available from MENU_ITEM_XML
            cmd.AppendLine(",	action.store_id as [StoreNumber]")
            ' The change-table column used for ExternalID is read from LiveLinkConfiguration on
            ' each call and inserted as written, so the setting has to name a column of
            ' menu_item_xml for the statement to run.
            cmd.AppendFormat(",	action.{0} as [ExternalID]{1}", LiveLinkConfiguration.ComprisIXVEVIKUpdatesSalesItemIDField, vbCrLf)
            ' dept_id fills ExternalGroupID, ExternalDepartmentID and ExternalCategoryID alike, so
            ' one sales item points to the same identifier at all three levels.
            cmd.AppendLine(",	menu_item.dept_id as [ExternalGroupID]")
            cmd.AppendLine(",	menu_item.dept_id as [ExternalDepartmentID]")
            cmd.AppendLine(",	menu_item.dept_id as [ExternalCategoryID]")
            ' link_id supplies Name, PollCode and PollCodeID, menu_item.name goes to Description,
            ' and Type is the constant 'Standard' on every row.
            cmd.AppendLine(",	menu_item.link_id as [Name]")
            cmd.AppendLine(",	menu_item.name as [Description]")
            cmd.AppendLine(",	menu_item.link_id as [PollCode]")
            cmd.AppendLine(",	menu_item.link_id as [PollCodeID]")
            cmd.AppendLine(",	menu_item.price as [SalesPrice]")
            cmd.AppendLine(",	menu_item.allow_waste as [Waste]")
            cmd.AppendLine(",   'Standard' as [Type]")
            cmd.AppendLine(",	(case action.operation when 'D' then 0 else 1 end) as [Status]")
            cmd.AppendLine(",	action.operation as [Operation]")
            'add additional fields needed for update process (check off update status)
            cmd.AppendLine(",	menu_item.item_type ")
            cmd.AppendLine(",	menu_item.short_name ")
            cmd.AppendLine(",	action.update_status ")
            cmd.AppendLine(",	action.uid ")
            cmd.AppendLine(",	menu_item.edit_date ")
            cmd.AppendLine(",	menu_item.edit_time ")
            cmd.AppendLine("from ")
            cmd.AppendLine("	menu_item_xml [action] with (nolock) ")
            cmd.AppendLine("left join menu_item with (nolock) ")
            ' The join uses item_id, which need not be the configured ExternalID column; a change
            ' whose menu_item row no longer exists is still returned with NULL item columns, and
            ' its Status comes from the operation alone.
            cmd.AppendLine("on	[action].item_id=menu_item.item_id ")
            cmd.AppendLine("where ")
            cmd.AppendFormat("	action.update_status={0} {1}", 0, vbCrLf)
            cmd.AppendLine("order by ")
            cmd.AppendLine("	action.uid ")

            If Helper.SqlCommand_List(cmd.ToString(), Me.Type.ToString(), errorString, _updateData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting MENU_ITEM details. Error: {0}", errorString)
                Return (False)
            End If

            If _updateData Is Nothing OrElse _updateData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to MENU_ITEM table returned an invalid dataset")
                Return (False)
            End If

            Return (True)
        End Function

        Public Function SaveResult(status As UpdateStatus) As Boolean Implements IDataUpdate.SaveResult
            Return (Helper.UpdateResult(_updateData, "menu_item_xml", "uid", status))
        End Function
    End Class

    ''' <summary>
    ''' Runs three queries over the same dept_type 2 change rows and stores the results in separate
    ''' department, category and group datasets. Data and ItemCount report the department set, the
    ''' Category and Group properties expose the other two, and SaveResult passes on only the
    ''' department set.
    ''' </summary>
    Public Class SalesItemDepartment
        Implements IDataUpdate

        Private Const _salesItemDeptTypeID As Integer = 2

        Private _entityID As Long
        Private _departmentData As DataSet
        Private _categoryData As DataSet
        Private _groupData As DataSet

        Public ReadOnly Property Type As UpdateType
            Get
                Return UpdateType.SalesItemDepartment
            End Get
        End Property

        Public ReadOnly Property ItemCount As Integer
            Get
                If _departmentData Is Nothing Then
                    Return (0)
                End If

                Return (_departmentData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property Data As DataSet
            Get
                Return (_departmentData)
            End Get
        End Property

        Public Shared ReadOnly Property DepartmentTypeID As Integer
            Get
                Return (_salesItemDeptTypeID)
            End Get
        End Property

        ''' <summary>
        ''' Its name is passed to Helper.SqlCommand_List for the category query, just as GroupType
        ''' names the group query.
        ''' </summary>
        Public ReadOnly Property CategoryType As UpdateType
            Get
                Return (UpdateType.SalesItemCategory)
            End Get
        End Property

        Public ReadOnly Property CategoryItemCount As Integer
            Get
                If _categoryData Is Nothing Then
                    Return (0)
                End If

                Return (_categoryData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property CategoryData As DataSet
            Get
                Return (_categoryData)
            End Get
        End Property

        Public ReadOnly Property GroupType As UpdateType
            Get
                Return (UpdateType.SalesItemGroup)
            End Get
        End Property

        Public ReadOnly Property GroupItemCount As Integer
            Get
                If _groupData Is Nothing Then
                    Return (0)
                End If

                Return (_groupData.Tables(0).Rows.Count)
            End Get
        End Property

        Public ReadOnly Property GroupData As DataSet
            Get
                Return (_groupData)
            End Get
        End Property

        ''' <summary>
        ''' _groupData is not assigned here; as a reference field it starts as Nothing, so
        ''' GroupItemCount returns 0 until GetData fills it.
        ''' </summary>
        Public Sub New(ByVal entityID As Long)
            _entityID = entityID
            _departmentData = Nothing
            _categoryData = Nothing
        End Sub

        Public Function GetData() As Boolean Implements IDataUpdate.GetData
            Dim cmd As StringBuilder = New StringBuilder(1024)
            Dim errorString As String = String.Empty

            'SQL statement for sales item default department (meaningless)
            cmd.AppendLine("select ")
            cmd.AppendFormat("  {0} as [EntityID] {1}", _entityID, vbCrLf)
            cmd.AppendLine(",	action.store_id as [StoreNumber]")
            cmd.AppendLine(",	inv_dept.name as [Name]")
            cmd.AppendLine(",	inv_dept.short_name as [Description]")
            ' short_name feeds both Description and PosCode. PosCode appears only in this
            ' department shape, while SortCode from dept_code also appears in the category shape.
            cmd.AppendLine(",	inv_dept.short_name as [PosCode]")
            cmd.AppendLine(",	inv_dept.dept_code as [SortCode]")
            cmd.AppendLine(",	action.dept_id as [ExternalID]")
            cmd.AppendLine(",	(case action.operation when 'D' then 0 else 1 end) as [Status]")
            cmd.AppendLine(",	action.operation as [Operation]")
            'add additional fields needed for update process (check off update status)
            cmd.AppendLine(",	action.uid ")
            cmd.AppendLine(",	action.update_status ")
            cmd.AppendLine(",	inv_dept.status ")
            cmd.AppendLine(",	inv_dept.edit_date ")
            cmd.AppendLine(",	inv_dept.edit_time ")
            cmd.AppendLine("from ")
            cmd.AppendLine("	inv_dept_xml [action] with (nolock) ")
            cmd.AppendLine("left join inv_dept with (nolock) ")
            cmd.AppendLine("on	inv_dept.dept_id=action.dept_id ")
            ' This fragment ends with a space rather than CRLF, so "where" follows on the same
            ' line, and that space is what keeps the two keywords apart.
            cmd.AppendFormat("and	inv_dept.dept_type={0} ", _salesItemDeptTypeID)
            cmd.AppendLine("where ")
            cmd.AppendFormat("      action.dept_type={0} {1}", _salesItemDeptTypeID, vbCrLf)
            cmd.AppendFormat("and	action.update_status={0} {1}", 0, vbCrLf)

            ' The three queries run in the order department, category, group. A failure returns
            ' False at once and leaves the later datasets as they were before the call, for
            ' example Nothing on a first call.
            If Helper.SqlCommand_List(cmd.ToString(), Me.Type.ToString(), errorString, _departmentData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting INV_DEPT details for sales item department. Error: {0}", errorString)
                Return (False)
            End If

            If _departmentData Is Nothing OrElse _departmentData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to INV_DEPT table for sales item department returned an invalid dataset")
                Return (False)
            End If

            'SQL statement for sales item category
            Dim category As StringBuilder = New StringBuilder(1024)
            category.AppendLine("select ")
            category.AppendFormat("  {0} as [EntityID] {1}", _entityID, vbCrLf)
            category.AppendLine(",	action.store_id as [StoreNumber]")
            category.AppendLine(",	inv_dept.name as [Name]")
            category.AppendLine(",	inv_dept.short_name as [Description]")
            category.AppendLine(",	inv_dept.dept_code as [SortCode]")
            category.AppendLine(",	action.dept_id as [ExternalID]")
            'CM expects [ExternalDepartmentID] value to be the same as [ExternalID] to link a Category to a Department
            category.AppendLine(",	action.dept_id as [ExternalDepartmentID]")
            category.AppendLine(",	(case action.operation when 'D' then 0 else 1 end) as [Status]")
            category.AppendLine(",	action.operation as [Operation]")
            'add additional fields needed for update process (check off update status)
            category.AppendLine(",	action.uid ")
            category.AppendLine(",	action.update_status ")
            category.AppendLine(",	inv_dept.status ")
            category.AppendLine(",	inv_dept.edit_date ")
            category.AppendLine(",	inv_dept.edit_time ")
            category.AppendLine("from ")
            category.AppendLine("	inv_dept_xml [action] with (nolock) ")
            category.AppendLine("left join inv_dept with (nolock) ")
            category.AppendLine("on	inv_dept.dept_id=action.dept_id ")
            category.AppendFormat("and	inv_dept.dept_type={0} {1}", _salesItemDeptTypeID, vbCrLf)
            category.AppendLine("where ")
            category.AppendFormat("      action.dept_type={0} {1}", _salesItemDeptTypeID, vbCrLf)
            category.AppendFormat("and	action.update_status={0} {1}", 0, vbCrLf)

            ' CategoryType.ToString() names this result "SalesItemCategory" in the call to
            ' Helper.SqlCommand_List, keeping it separate from the department result.
            If Helper.SqlCommand_List(category.ToString(), CategoryType.ToString(), errorString, _categoryData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting INV_DEPT details for sales item category. Error: {0}", errorString)
                Return (False)
            End If

            If _categoryData Is Nothing OrElse _categoryData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to INV_DEPT table for sales item category returned an invalid dataset")
                Return (False)
            End If

            'SQL statement for sales item group
            Dim group As StringBuilder = New StringBuilder(1024)
            group.AppendLine("select ")
            group.AppendFormat("  {0} as [EntityID] {1}", _entityID, vbCrLf)
            group.AppendLine(",	action.store_id as [StoreNumber]")
            group.AppendLine(",	inv_dept.name as [Name]")
            group.AppendLine(",	inv_dept.short_name as [Description]")
            ' The group shape carries only the names and ExternalID plus the bookkeeping columns,
            ' with no SortCode, PosCode or ExternalDepartmentID.
            group.AppendLine(",	action.dept_id as [ExternalID]")
            'add additional fields needed for update process (check off update status)
            group.AppendLine(",	(case action.operation when 'D' then 0 else 1 end) as [Status]")
            group.AppendLine(",	action.operation as [Operation]")
            group.AppendLine(",	action.uid ")
            group.AppendLine(",	action.update_status ")
            group.AppendLine(",	inv_dept.status ")
            group.AppendLine(",	inv_dept.edit_date ")
            group.AppendLine(",	inv_dept.edit_time ")
            group.AppendLine("from ")
            group.AppendLine("	inv_dept_xml [action] with (nolock) ")
            group.AppendLine("left join inv_dept with (nolock) ")
            group.AppendLine("on	inv_dept.dept_id=action.dept_id ")
            group.AppendFormat("and	inv_dept.dept_type={0} {1}", _salesItemDeptTypeID, vbCrLf)
            group.AppendLine("where ")
            group.AppendFormat("      action.dept_type={0} {1}", _salesItemDeptTypeID, vbCrLf)
            group.AppendFormat("and	action.update_status={0} {1}", 0, vbCrLf)

            If Helper.SqlCommand_List(group.ToString(), GroupType.ToString(), errorString, _groupData) = False Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Failed getting INV_DEPT details for sales item group. Error: {0}", errorString)
                Return (False)
            End If

            If _groupData Is Nothing OrElse _groupData.Tables.Count <= 0 Then
                LogEvent(EventLogEntryType.Error, "(IXVEVIK) Query to INV_DEPT table for sales item group returned an invalid dataset")
                Return (False)
            End If

            Return (True)
        End Function

        ''' <summary>
        ''' Only the department dataset's uid values reach Helper.UpdateResult. All three queries
        ''' read inv_dept_xml with the same dept_type and update_status filters, so the category and
        ''' group rows are drawn from that same change table.
        ''' </summary>
        Public Function SaveResult(status As UpdateStatus) As Boolean Implements IDataUpdate.SaveResult
            Return (Helper.UpdateResult(_departmentData, "inv_dept_xml", "uid", status))
        End Function
    End Class

End Namespace
