' Parses sale-related XML from the Compris feed into the class's shared Sale object and into
' SaleEventDetail records. ProcessSale creates a fresh SaleDetail in the class-level Sale field,
' reads its type attribute and hands the element to a handler chosen by that type.
' ProcessSaleDetails and ProcessSaleTotal read and write Sale directly, so they rely on
' ProcessSale having set it first. ProcessEventParameter is separate: it maps one named parameter
' element onto an event record passed ByRef. Every method catches its own exceptions, logs them
' through AlertAndLogEvent and returns False, and each caller treats False as failure and stops.
Imports System.Xml

Imports Brinofen.POS.Common
Imports Brinofen.POS.Common.Utilities
Imports Brinofen.BusinessObjects.LiveLink
Imports Brinofen.LiveLink.Interface.Services
Imports Brinofen.LiveLink.Interface.Services.Implementations

Namespace MxCompris

    Partial Public Class Compris

#Region " Methods: ProcessEventParameter "

        ''' <summary>
        '''     Extracts Event Parameter information
        ''' </summary>
        ''' <param name="XmlElem"></param>
        ''' <param name="SaleEvent"></param>
        ''' <returns>Boolean</returns>
        Private Function ProcessEventParameter(ByVal XmlElem As XmlNode, ByRef SaleEvent As SaleEventDetail) As Boolean

            ' Receives the parameter's name attribute and chooses which SaleEvent field the
            ' element's child value is written to.
            Dim ParamName As String

            Try

                ' If the name attribute cannot be read, the parameter is rejected before any field
                ' of SaleEvent is touched.
                If Not GetXmlAttribute(XmlElem, "name", ParamName, String.Empty) Then
                    Return False
                End If
                ' Each call handles exactly one parameter element, so a complete event is built by
                ' calling this once per parameter. The typed default in each case (0, False, 0.0,
                ' 0D or an empty string) also decides which GetXmlChildValue overload is bound. A
                ' name that matches no case changes nothing and still returns True, so unknown
                ' parameters are ignored.
                Select Case ParamName
                    Case "ticket-number"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TicketNumber, 0) Then Return False
                    Case "transaction-id"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TransactionId, 0) Then Return False
                    Case "is-transaction"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.IsTransaction, False) Then Return False
                    Case "transaction-date"
                        ' The dates use the overload with no default argument, as Sale.Time and
                        ' Sale.BusinessDate do further down.
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TransactionDate) Then Return False
                    Case "amount"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.Amount, 0.0) Then Return False
                    Case "order-unique-id"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.OrderUniqueId, String.Empty) Then Return False
                    Case "description"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.Description, "") Then Return False
                    Case "account"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.Account, 0) Then Return False
                    Case "dept-name"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.DeptName, "") Then Return False
                    Case "dept-id"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.DeptId, 0) Then Return False
                    Case "driver-id"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.DriverId, 0) Then Return False
                    Case "name"
                        ' The site and time-punch cases write through the nested SiteInfo and
                        ' TimePunch objects. If either is Nothing, the access throws, and the
                        ' Catch below turns that into a logged False.
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.Name, String.Empty) Then Return False
                    Case "number"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.StoreNumber, String.Empty) Then Return False
                    Case "address"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.Address, "") Then Return False
                    Case "city"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.City, "") Then Return False
                    Case "state"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.State, "") Then Return False
                    Case "zip"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.Zip, "") Then Return False
                    Case "voice"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.SiteInfo.PhoneNumber, "") Then Return False
                    Case "type"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TimePunch.Type, "") Then Return False
                    Case "employee-name"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TimePunch.EmployeeName, "") Then Return False
                    Case "employee-id"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TimePunch.EmployeeID, 0) Then Return False
                    Case "job-code"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TimePunch.JobCode, "") Then Return False
                    Case "input-method"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.TimePunch.InputMethod, 0) Then Return False
                    Case "requested-total-amount"
                        ' 0D is a Decimal literal, whereas amount uses the Double literal 0.0, so
                        ' these totals are bound to a different overload than Amount.
                        If Not GetXmlChildValue(XmlElem, SaleEvent.RequestedTotalAmount, 0D) Then Return False
                    Case "approved-total-amount"
                        If Not GetXmlChildValue(XmlElem, SaleEvent.ApprovedTotalAmount, 0D) Then Return False
                End Select

            Catch ex As Exception
                ' The exception is logged but not rethrown. Callers only see False.
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessEventParameter] - " & ex.Message)
                Return False
            End Try
            Return True

        End Function

#End Region

#Region " Methods: ProcessSale "

        ''' <summary>
        '''     Processes Sale Element
        ''' </summary>
        ''' <param name="XmlElem"></param>
        ''' <returns></returns>
        Private Function ProcessSale(ByVal XmlElem As XmlNode) As Boolean
            Try

                ' Replaces any earlier SaleDetail. The handlers below fill this shared field
                ' rather than receiving the sale as a parameter.
                Sale = New SaleDetail
                ' The type attribute is required; without it no handler runs and the sale is
                ' rejected.
                If Not GetXmlAttribute(XmlElem, "type", Sale.Type, String.Empty) Then
                    Return False
                End If
                ' The result is not checked, so a missing or unreadable tax-exempt attribute does
                ' not stop the sale.
                GetXmlAttribute(XmlElem, "tax-exempt", Sale.TaxExempt, False)

                ' Only the three void and refund types also pass their type name to the handler. A
                ' type not listed here falls through and still returns True.
                Select Case Sale.Type
                    Case "tendered"
                        If Not ProcessSaleTendered(XmlElem) Then Return False
                    Case "waste"
                        If Not ProcessSaleWaste(XmlElem) Then Return False
                    Case "cancel"
                        If Not ProcessSaleCancel(XmlElem) Then Return False
                    Case "manager-void"
                        If Not ProcessSaleManagerVoid(XmlElem, "manager-void") Then Return False
                    Case "customer-refund"
                        If Not ProcessSaleRefund(XmlElem, "customer-refund") Then Return False
                    Case "post-tender-void"
                        If Not ProcessSalePostTenderVoid(XmlElem, "post-tender-void") Then Return False
                    ' This case has no body, so an auto-close sale is accepted and discarded,
                    ' exactly as an unlisted type is.
                    Case "auto-close"
                End Select
                ' This line is reached only on success. On an early Return False or an exception
                ' it is skipped, so Sale keeps the partly filled object until the next ProcessSale
                ' replaces it.
                Sale = Nothing

            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSale] - " & ex.Message)
                Return False
            End Try
            Return True

        End Function


        ''' <summary>
        '''     Process Sale Information
        ''' </summary>
        ''' <param name="XmlElem"></param>
        ''' <returns></returns>
        Private Function ProcessSaleDetails(ByVal XmlElem As XmlNode) As Boolean

            Try

                ' Children are visited in document order. Repeated elements such as sale-item or
                ' coupon call their handler once each, adding to the same collection. Text or
                ' comment nodes, and unknown names, match no case and are skipped.
                For Each XmlChildElem As XmlNode In XmlElem.ChildNodes
                    Select Case XmlChildElem.Name
                        Case "store-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.StoreId, "") Then Return False
                        Case "transaction-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.TransactionId, 0) Then Return False
                        Case "terminal-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.TerminalId, 0) Then Return False
                        Case "check-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.CheckId, 0) Then Return False
                        Case "guest-count"
                            If Not GetXmlChildValue(XmlChildElem, Sale.GuestCount, 0) Then Return False
                        Case "time"
                            If Not GetXmlChildValue(XmlChildElem, Sale.Time) Then Return False
                        Case "vat-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.VatID, "") Then Return False
                        Case "date"
                            If Not GetXmlChildValue(XmlChildElem, Sale.SaleDate, "") Then Return False
                        Case "business-date"
                            ' Unlike most fields, a failure to read business-date is ignored and
                            ' parsing continues.
                            GetXmlChildValue(XmlChildElem, Sale.BusinessDate)

                        Case "order-unique-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.OrderUniqueId, "") Then Return False

                        Case "operator"
                            If Not ProcessSaleOperator(XmlChildElem, Sale.Operator) Then Return False

                        Case "sale-item"
                            If Not ProcessSaleItem(XmlChildElem, Sale.Items) Then Return False

                        Case "tax"
                            If Not ProcessSaleTax(XmlChildElem) Then Return False

                        Case "total"
                            If Not ProcessSaleTotal(XmlChildElem) Then Return False

                        Case "discount"
                            If Not ProcessSaleDiscount(XmlChildElem, Sale.Discount) Then Return False

                        Case "coupon"
                            If Not ProcessSaleCoupon(XmlChildElem, Sale.Coupons, 1) Then Return False

                        Case "tender"
                            If Not ProcessSaleTender(XmlChildElem) Then Return False

                        Case "change"
                            If Not ProcessSaleChange(XmlChildElem) Then Return False

                        Case "surcharge"
                            ' A configuration flag decides whether a surcharge becomes an entry in
                            ' Sale.Items or is handled on its own. Neither path's result is
                            ' checked, so a bad surcharge never aborts the sale.
                            If LiveLinkConfiguration.ComprisProcessSalesSurchargeAsSalesItem Then
                                ProcessSalesSurchargeAsSalesItem(XmlChildElem, Sale.Items)
                            Else
                                ProcessSaleSurcharge(XmlChildElem)
                            End If

                        Case "security-operator"
                            ' The result is ignored, so a malformed security-operator does not
                            ' fail the sale, unlike operator above.
                            ProcessSaleOperator(XmlChildElem, Sale.SecurityOperator)

                        Case "terminal-name"
                            If Not GetXmlChildValue(XmlChildElem, Sale.TerminalName, String.Empty) Then Return False

                        Case "invoice-number"
                            If Not GetXmlChildValue(XmlChildElem, Sale.InvoiceNumber, String.Empty) Then Return False

                        Case "associated-trans-id"
                            If Not GetXmlChildValue(XmlChildElem, Sale.AssociatedTransId, 0) Then Return False

                        Case "delivery-info"
                            ' Time, TransactionId and Operator are passed as they stand at this
                            ' point. If delivery-info comes before those elements in the XML, the
                            ' handler sees their earlier values, not the ones read later.
                            If Not ProcessDeliveryInfo(XmlChildElem, Sale.Time, Sale.TransactionId, Sale.Operator, Sale.DeliveryGridInfo) Then Return False

                    End Select
                Next

            Catch ex As Exception
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleDetails] - " & ex.Message)
                Return False
            End Try
            Return True

        End Function


        ''' <summary>
        '''     Process Sale Total element
        ''' </summary>
        ''' <param name="XmlElem"></param>
        ''' <returns></returns>
        Private Function ProcessSaleTotal(ByVal XmlElem As XmlNode) As Boolean

            Try

                ' The total's type is required and is also the fallback used to set the service
                ' type below.
                If Not GetXmlAttribute(XmlElem, "type", Sale.Total.Type, String.Empty) Then
                    Return False
                End If

                ' Fills the Sale.Total object, which must already exist on the new SaleDetail, or
                ' the Catch reports False.
                For Each XmlChildElem As XmlNode In XmlElem.ChildNodes
                    Select Case XmlChildElem.Name
                        Case "amount"
                            If Not GetXmlChildValue(XmlChildElem, Sale.Total.Amount, 0.0) Then Return False
                        Case "net-sales-amount"
                            If Not GetXmlChildValue(XmlChildElem, Sale.Total.NetAmount, 0.0) Then Return False
                        Case "gross-sales-amount"
                            If Not GetXmlChildValue(XmlChildElem, Sale.Total.GrossAmount, 0.0) Then Return False
                        Case "dept-class"
                            ' The result is ignored. When present, this element supplies the
                            ' department and class values used for the service type below.
                            ProcessDeptClass(XmlChildElem, Sale.Total.DepartmentID, Sale.Total.DepartmentName, Sale.Total.ClassID, Sale.Total.ClassName)
                    End Select
                Next

                ' The service type is resolved after the loop, so the department name from
                ' dept-class is available whatever position that element had.
                Dim IsServiceTypeAdded As Boolean = False
                ' When the flag is on, the department name is tried first. The total's type is
                ' used only if the flag is off or SetServiceType returns False for the department.
                ' For example, with the flag off, the type attribute alone decides Total.Service.
                If LiveLinkConfiguration.ComprisServiceTypeUseTotalDepartment Then
                    IsServiceTypeAdded = Me.SetServiceType(Sale.Total.Service, Sale.Total.DepartmentName)
                End If
                If Not IsServiceTypeAdded Then
                    ' The result of this fallback is not checked, so an unrecognised total type
                    ' still lets the total succeed.
                    SetServiceType(Sale.Total.Service, Sale.Total.Type)
                End If

            Catch ex As Exception
                ' As in the other methods, the exception becomes a logged False, which makes
                ' ProcessSaleDetails stop at this element.
                AlertAndLogEvent(EventLogEntryType.Error, "Exception: [ProcessSaleTotal] - " & ex.Message)
                Return False
            End Try
            Return True

        End Function

#End Region

    End Class

End Namespace
