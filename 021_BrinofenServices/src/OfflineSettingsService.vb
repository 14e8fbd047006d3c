' Overwrites locally held copies of settings and reference tables with values passed in by the
' caller. Each public function opens its own read-committed transaction, clears the target table
' through a `DeleteAll` query, inserts the supplied row or rows through the matching insert query,
' and then commits or rolls back based on the counts those inserts return. Most functions commit
' only when every insert reports a positive count, but entity status and currency use looser
' checks. When an exception occurs, the transaction is rolled back and the exception goes to the
' Enterprise Library "Service Policy", which decides whether it is rethrown or swallowed.
' Functions share no state, so they can be called in any order.
Option Explicit On
Option Strict On

Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
Imports Brinofen.BusinessObjects
Imports Brinofen.Data
Imports Brinofen.Data.DataUtility
Imports Brinofen.Data.OfflineSettingsData

''' <summary>
''' Module members are shared and need no instance. There are no module-level fields, so each call
''' depends only on its argument and the transaction it opens itself.
''' </summary>
Public Module OfflineSettingsService

    ''' <summary>
    ''' Replaces the banking deposit settings with the single row held by the argument. Example: an
    ''' insert result of 1 commits and returns True, while a result of 0 rolls back, leaving the
    ''' rows that the delete removed in place, and returns False.
    ''' </summary>
    Public Function ReplaceBankingDepositSettings(bankingDepositSettings As Brinofen.BusinessObjects.BankingDepositSettings) As Boolean
        ' Starting at -1 means any path that never gets a result back from the insert ends with
        ' the method returning False.
        Dim returnValue As Integer = -1

        Dim tx As System.Data.SqlClient.SqlTransaction
        ' The transaction is started before the Try. If starting it fails, the exception reaches
        ' the caller directly, with no rollback and no exception policy.
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            With bankingDepositSettings
                ' The delete's returned count is not used, so clearing an already empty table does
                ' not stop the insert. Because the delete runs inside the same transaction, a
                ' later rollback brings the deleted rows back.
                qryRENVATECBankingDepositSetting_DeleteAll(tx, 0, False)
                ' Arguments bind by position, so their order must match the insert's parameter
                ' list exactly. Here the settings ID goes first.
                returnValue = qryRENVATECBankingDepositSetting_Insert(.BankingDepositSettingsID, .ShowCollectionAmount, .ShowVariance, .ShowReceiptNo, .ShowDisclaimers, .ShowWitness, .AllowLostOption, .AllowSave, .ShowEFTPOS, .ShowReport, .ShowImport, .ShowAllUnconfirmed, .AuthorisationCheck, tx, 0, False)
            End With
            ' The decision rests only on the insert's count, because the delete's result was
            ' discarded above.
            If returnValue > 0 Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            ' This undoes both the delete and any insert, so the table keeps its previous contents
            ' whenever an exception reaches this point.
            RollbackTransaction(tx)

            ' `HandleException` returns True when the named policy asks for a rethrow. A bare
            ' `Throw` then rethrows the same exception with its original stack trace. Otherwise
            ' execution falls through to the final `Return`.
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' returnValue is not reset in the Catch. When the policy swallows an error, the result
        ' depends on whatever value returnValue held at that moment, which is -1 if the insert
        ' never returned.
        Return returnValue > 0
    End Function
    ''' <summary>
    ''' Replaces the banking settings row using the same delete, insert, then commit-or-rollback
    ''' sequence. The insert takes a much wider argument list, with the settings ID first and the
    ''' transaction arguments last.
    ''' </summary>
    Public Function ReplaceBankingSettings(bankingSettings As Brinofen.BusinessObjects.BankingSettings) As Boolean
        Dim returnValue As Integer = -1

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            With bankingSettings
                qryRENVATECBankingSetting_DeleteAll(tx, 0, False)
                ' `CInt` makes the conversion explicit because Option Strict rejects implicit
                ' narrowing. A value outside the Integer range would raise `OverflowException`,
                ' which the Catch below rolls back and hands to the policy.
                returnValue = qryRENVATECBankingSetting_Insert(.SettingID, .NumberOfDeposits, .DropAmountMax, .DropAmountMin, .DropThresholdAmount, .AllowDropVariance, .ShowDepositDetail, .ShowDepositNo, .ShowReceiptNo, .ShowTopSafe, .ShowBottomSafe, .ShowDropAmount, .ShowDisclaimers, .SelectTransactionsOnLoad, .ShowEnvelopeNo, .DefaultEnvelopeNo, .ShowPreparedBy, .ShowVerifiedBy, .ShowBankedBy, .ShowWitness, .ShowCards, .ShowCatering, .ShowVouchers, .ShowCheques, .ShowVouchercheques, .ShowPaidIn, .ShowPaidOut, .ShowCashout, .ShowGiftCertificatesSold, .ShowGiftCertificatesRedeemed, .ShowWithhold, .ShowRebank, .VarianceToleranceForReason, .VarianceToleranceForNotification, .VarianceToleranceForComment, .CheckForCashupsNotVerified, .CheckForRegistersNotClosed, .PrintOnAuthoriseFilePath, .ShowReport, .ShowSummary, .ShowKPIs, .AuthoriseOnSummaryOnly, .ShowBankingTransactions, .OneDropPerBanking, .UpdateSummaryOnBanking, .DepositSlipFilePath, .SyncOffline, .AllowBagNumberEdit, .ValidateEnvelopeNo, .ValidateDepositNo, .ShowExpectedAmount, .SubtractRebankFromCashOverShort, .UseCashCountControl, .BankingDenominationCutoff, .DepositNoMask, .EnvelopeNoMask, CInt(.MaxBankingsPerDay), .ShowDropInfo, .EnforceSeparateAuthorisingUsers, .ShowNonSales, .PaidInType, .ShowLoyaltyCard, .ShowCashupDeposit, tx, 0, False)
            End With
            If returnValue > 0 Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue > 0
    End Function

    ''' <summary>
    ''' Replaces the cash-up settings row. Unlike the other settings inserts, it passes every value
    ''' through a local and puts the settings ID last.
    ''' </summary>
    Public Function ReplaceCashupSettings(CashupSettings As Brinofen.BusinessObjects.CashUpSettings) As Boolean
        Dim returnValue As Integer = -1

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            With CashupSettings
                ' Runs before the properties are read, so an exception thrown by a property getter
                ' below still rolls back this delete.
                qryRENVATECCashUpSetting_DeleteAll(tx, 0, False)

                ' Each local's declared type must be one the property converts to without
                ' narrowing, because Option Strict rejects implicit narrowing. The locals are then
                ' passed to the insert in exactly this order.
                Dim description As String = .Description
                Dim useBlindCount As Boolean = .UseBlindCount
                Dim useStartingFloatCount As Boolean = .UseStartingFloatCount
                Dim allowStartingFloatSelection As Boolean = .AllowStartingFloatSelection
                Dim showStartingFloatVariance As Boolean = .ShowStartingFloatVariance
                Dim useFixedFloat As Boolean = .UseFixedFloat
                Dim cashCountDisplay As Byte = .CashCountDisplay
                Dim allowRelease As Boolean = .AllowRelease
                Dim allowSave As Boolean = .AllowSave
                Dim allowManagerOverride As Boolean = .AllowManagerOverride
                Dim recountAllowance As Byte = .RecountAllowance
                Dim registerCountVisible As Boolean = .RegisterCountVisible
                Dim floatCountVisible As Boolean = .FloatCountVisible
                Dim allowFloatTopUp As Boolean = .AllowFloatTopUp
                Dim floatMinimum As Decimal = .FloatMinimum
                Dim floatDenominationCutoff As String = .FloatDenominationCutoff
                Dim floatAutoCalculate As Boolean = .FloatAutoCalculate
                Dim registerCountIncludesSubTotal As Boolean = .RegisterCountIncludesSubTotal
                Dim registerCountIncludesFloat As Boolean = .RegisterCountIncludesFloat
                Dim countDisplayOrder As Byte = .CountDisplayOrder
                Dim varianceToleranceForReason As Decimal = .VarianceToleranceForReason
                Dim varianceToleranceForNotification As Decimal = .VarianceToleranceForNotification
                Dim showTeamMember As Boolean = .ShowTeamMember
                Dim showDisclaimers As Boolean = .ShowDisclaimers
                Dim showKPIs As Boolean = .ShowKPIs
                Dim showVerificationAuthorisation As Boolean = .ShowVerificationAuthorisation
                Dim showCountByMachine As Byte = .ShowCountByMachine
                Dim showCashCounted As Byte = .ShowCashCounted
                Dim showClosingFloat As Byte = .ShowClosingFloat
                Dim showFloat As Byte = .ShowFloat
                Dim showSkims As Byte = .ShowSkims
                Dim showCards As Byte = .ShowCards
                Dim showCatering As Byte = .ShowCatering
                Dim showVouchers As Byte = .ShowVouchers
                Dim showCheques As Byte = .ShowCheques
                Dim showVoucherCheques As Byte = .ShowVoucherCheques
                Dim showPaidIn As Byte = .ShowPaidIn
                Dim showPaidOut As Byte = .ShowPaidOut
                Dim showCashOut As Byte = .ShowCashOut
                Dim showGiftCertificatesSold As Byte = .ShowGiftCertificatesSold
                Dim showGiftCertificatesRedeemed As Byte = .ShowGiftCertificatesRedeemed
                Dim showTotalTendered As Byte = .ShowTotalTendered
                Dim showSales As Byte = .ShowSales
                Dim showCashOverShort As Byte = .ShowCashOverShort
                Dim showCashOverShortDetail As Boolean = .ShowCashOverShortDetail
                Dim showBankingEnvelope As Byte = .ShowBankingEnvelope
                Dim showVarianceExplanation As Boolean = .ShowVarianceExplanation
                Dim allowSalesRefresh As Boolean = .AllowSalesRefresh
                Dim printOnVarianceFilePath As String = .PrintOnVarianceFilePath
                Dim showFinalMessage As Boolean = .ShowFinalMessage
                Dim showFinalMessageOnDepositThreshold As Boolean = .ShowFinalMessageOnDepositThreshold
                Dim useBlindCountForStartingFloat As Boolean = .UseBlindCountForStartingFloat
                Dim showReport As Boolean = .ShowReport
                Dim allowDepositListRefresh As Boolean = .AllowDepositListRefresh
                Dim allowManualTeamMember As Boolean = .AllowManualTeamMember
                Dim syncOffline As Boolean = .SyncOffline
                Dim enforceContinueVarianceCheck As Boolean = .EnforceContinueVarianceCheck
                Dim printCashierReportOnAuthorise As Boolean = .PrintCashierReportOnAuthorise
                Dim singleAuthorisationButton As Boolean = .SingleAuthorisationButton
                Dim startingFloatVarianceToleranceForReason As Decimal = .StartingFloatVarianceToleranceForReason
                Dim startingFloatVarianceToleranceForNotification As Decimal = .StartingFloatVarianceToleranceForNotification
                Dim floatMaximum As Decimal = .FloatMaximum
                Dim showCountByMachineForRegisterCount As Boolean = .ShowCountByMachineForRegisterCount
                Dim printOnAuthoriseFilePath As String = .PrintOnAuthoriseFilePath
                Dim allowStartingFloatVariance As Boolean = .AllowStartingFloatVariance
                Dim allowSameWitness As Boolean = .AllowSameWitness
                Dim clearCountIfVariance As Boolean = .ClearCountIfVariance
                Dim showNonSales As Byte = .ShowNonSales
                Dim showVouchersSales As Byte = .ShowVouchersSales
                Dim showVouchersOver As Byte = .ShowVouchersOver
                Dim showLoyaltyCard As Byte = .ShowLoyaltyCard
                ' This flag is held as an Integer, while the other display settings around it are
                ' Byte or Boolean, so its local type differs from its neighbours.
                Dim showCardIndividual As Integer = .ShowCardIndividual
                Dim showTeamMemberAuthorisation As Boolean = .ShowTeamMemberAuthorisation
                Dim showDeposit As Byte = .ShowDeposit
                Dim useStartingFloatFromPOS As Boolean = .UseStartingFloatFromPOS
                Dim showCashierClose As Boolean = .ShowCashierClose
                Dim showCashierForCloseWithoutSales As Boolean = .ShowCashierForCloseWithoutSales

                ' Arguments are positional, and the cash-up settings ID comes after all the
                ' setting values, just before the transaction arguments. Moving it to the front
                ' would shift every value into the wrong parameter.
                returnValue = qryRENVATECCashUpSetting_Insert(description, useBlindCount, useStartingFloatCount, allowStartingFloatSelection, showStartingFloatVariance, useFixedFloat, cashCountDisplay, allowRelease, allowSave, allowManagerOverride, recountAllowance, registerCountVisible, floatCountVisible, allowFloatTopUp, floatMinimum, floatDenominationCutoff, floatAutoCalculate, registerCountIncludesSubTotal, registerCountIncludesFloat, countDisplayOrder, varianceToleranceForReason, varianceToleranceForNotification, showTeamMember, showDisclaimers, showKPIs, showVerificationAuthorisation, showCountByMachine, showCashCounted, showClosingFloat, showFloat, showSkims, showCards, showCatering, showVouchers, showCheques, showVoucherCheques, showPaidIn, showPaidOut, showCashOut, showGiftCertificatesSold, showGiftCertificatesRedeemed, showTotalTendered, showSales, showCashOverShort, showCashOverShortDetail, showBankingEnvelope, showVarianceExplanation, allowSalesRefresh, printOnVarianceFilePath, showFinalMessage, showFinalMessageOnDepositThreshold, useBlindCountForStartingFloat, showReport, allowDepositListRefresh, allowManualTeamMember, syncOffline, enforceContinueVarianceCheck, printCashierReportOnAuthorise, singleAuthorisationButton, startingFloatVarianceToleranceForReason, startingFloatVarianceToleranceForNotification, floatMaximum, showCountByMachineForRegisterCount, printOnAuthoriseFilePath, allowStartingFloatVariance, allowSameWitness, clearCountIfVariance, showNonSales, showVouchersSales, showVouchersOver, showLoyaltyCard, showCardIndividual, showTeamMemberAuthorisation, showDeposit, useStartingFloatFromPOS, showCashierClose, showCashierForCloseWithoutSales, .CashupSettingsID, tx, 0, False)
            End With
            ' Commits only for a positive insert count, for example 1. A count of 0 rolls back and
            ' restores the deleted row.
            If returnValue > 0 Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue > 0
    End Function

    ''' <summary>
    ''' Replaces the float count settings row using the same single-row pattern as the banking
    ''' methods, with the settings ID as the first insert argument.
    ''' </summary>
    Public Function ReplaceFloatCountSettings(FloatCountSettings As Brinofen.BusinessObjects.FloatCountSettings) As Boolean
        Dim returnValue As Integer = -1

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            With FloatCountSettings
                qryRENVATECFloatCountSetting_DeleteAll(tx, 0, False)
                ' The argument order follows the insert's parameters. Several witness and display
                ' flags sit next to each other here, so a swap between two of them would still
                ' compile.
                returnValue = qryRENVATECFloatCountSetting_Insert(.FloatCountSettingsID, .UseBlindCount, .CashCountDisplay, .AllowRelease, .AllowVariance, .ShowRegisters, .ShowLooseCoins, .ShowWitnessForMorning, .ShowWitnessForChangeOver, .ShowWitnessForNight, .ShowChangeRebank, .ShowChangeReceive, .ShowChangeSwap, .ShowChangeBagNo, .ChangeBagNoDefaultValue, .VarianceToleranceForReason, .VarianceToleranceForNotification, .ShowDisclaimers, .ShowComment, .AutoPopulateRegisters, .RecountAllowance, .ShowFinalMessage, .PrintOnVarianceFilePath, .ShowBankingInfo, .BankingDenominationCutoff, .UseChangeFund, .ChangeReceiveCashCountDisplay, .ChangeRebankCashCountDisplay, .ShowWitnessForChangeReceive, .ShowWitnessForChangeRebank, .SyncOffline, .SingleAuthorisationButton, .AllowBagNumberEdit, .ShowTargetStoreFloat, .RegisterConfirmationEnabled, .EnforceSeparateAuthorisingUsers, tx, 0, False)
            End With
            If returnValue > 0 Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue > 0
    End Function

    ''' <summary>
    ''' Replaces all customisation rows with the list's contents inside one transaction. With an
    ''' empty list the loop never runs, returnValue stays True, and the now empty table is
    ''' committed.
    ''' </summary>
    Public Function ReplaceCustomisations(offlineCustomisationList As Brinofen.BusinessObjects.OfflineCustomisationList) As Boolean
        ' Starts True so that it can be combined with each insert result through `AndAlso`. It
        ' becomes False permanently after the first insert that does not return a positive count.
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            ' Clears the table before any insert, so after a commit the table holds exactly the
            ' list's items.
            qryRENVATECCustomisation_DeleteAll(tx, 0, False)
            For Each offlineCustomisation As Brinofen.BusinessObjects.OfflineCustomisation In offlineCustomisationList
                With offlineCustomisation
                    ' AndAlso short-circuits. Once one insert returns zero or less, every later
                    ' insert in the loop is skipped, yet the loop keeps going. The transaction is
                    ' then rolled back, so the table keeps its old rows, and the method returns
                    ' False.
                    returnValue = returnValue AndAlso qryRENVATECCustomisation_Insert(.CustomisationID, .FunctionID, String.Empty, .FunctionBigint1, .FunctionBigint2, .FunctionVarchar1, .FunctionVarchar2, .FunctionFloat1, .FunctionFloat2, .FunctionDate1, .FunctionDate2, .EntityID, String.Empty, tx, 0, False) > 0
                End With
            Next
            ' Commits only if every insert that ran returned a positive count.
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            ' Unlike the single-row methods, the result is forced to False here, so a swallowed
            ' exception always reports failure.
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces all customisation entity rows with the list's contents, using the same
    ''' delete-then-accumulate pattern as the customisations method. An empty list commits an empty
    ''' table and returns True.
    ''' </summary>
    Public Function ReplaceCustomisationEntities(offlineCustomisationEntityList As Brinofen.BusinessObjects.OfflineCustomisationEntityList) As Boolean
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            qryRENVATECCustomisationEntity_DeleteAll(tx, 0, False)
            For Each offlineCustomisationEntity As Brinofen.BusinessObjects.OfflineCustomisationEntity In offlineCustomisationEntityList
                With offlineCustomisationEntity
                    ' Example: for three entities whose first insert returns 1 and second returns
                    ' 0, returnValue is True, then False, and the third insert never runs.
                    returnValue = returnValue AndAlso qryRENVATECCustomisationEntity_Insert(.CustomisationEntityID, .CustomisationID, .FunctionBigint1, .FunctionBigint2, .FunctionVarchar1, .FunctionVarchar2, .FunctionFloat1, .FunctionFloat2, .FunctionDate1, .FunctionDate2, .EntityID, tx, 0, False) > 0
                End With
            Next
            ' A False result here rolls back the delete as well, so the table keeps its earlier
            ' rows.
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces all polled-data translation rows with the list's contents in one transaction, using
    ''' the same accumulate-and-commit pattern as the other list methods.
    ''' </summary>
    Public Function ReplacePolledDataTranslations(polledDatTranslationList As Brinofen.BusinessObjects.PolledDataTranslationList) As Boolean
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            qryRENVATECPolledDataTranslation_DeleteAll(tx, 0, False)
            For Each polledDataTranslation As Brinofen.BusinessObjects.PolledDataTranslation In polledDatTranslationList
                With polledDataTranslation
                    ' The type code is passed to the insert in its string form, produced by
                    ' `ToString`, rather than as its own type.
                    returnValue = returnValue AndAlso qryRENVATECPolledDataTranslation_Insert(.PolledDataTranslationID, .EntityID, .POSConfigID, .UseDefault, .TypeCode.ToString(), .PollCode, .PollCodeID, .SystemCode, .SystemCodeID, tx, 0, False) > 0
                End With
            Next
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces the single poll POS configuration row. It succeeds only when the insert returns a
    ''' positive count, and then commits the delete and insert together.
    ''' </summary>
    Public Function ReplacePollPOS(pollPOS As Brinofen.BusinessObjects.PollPos) As Boolean
        Dim returnValue As Integer = -1

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            With pollPOS
                ' Clearing first keeps the table to one row after a commit, and that row comes
                ' from the argument.
                qryRENVATECPollPOS_DeleteAll(tx, 0, False)
                returnValue = qryRENVATECPollPOS_Insert(.PollPOSID, .TranslateUsing1, .TranslateUsing2, .TranslateUsing3, .TranslateUsing4, .TranslateUsing5, .Frequency, .RegisterType, .DivCountBy1000, .Cashup, .ProcessLoyalty, .ProcessTransactionSummary, .PollAmountIncludesDiscount, .PollAmountIncludesCompliment, .PollAmountIncludesFree, .PollAmountIncludesWaste, .PollAmountIncludesRounding, .StoreDiscount, .StoreCompliment, .StoreFree, .StoreWaste, .ClerkIDNameSetup, .ItemApplyTaxSetup, .ItemTaxRateSetup, .DayShiftProcessing, .CustomerCountProcessing, .TranslateUsingControlInfoItem, .TranslateUsingControlInfoItemID, .FinancialPollAmount, .FinancialPollCount, .FinancialCategory, .PollAmountIncludesTax, .LogLevel, .CheckForDupes, .DupeType, .EatInOut, .DiscountPositive, .ItemVoidPositive, .ServiceCategory, .ServiceTime1, .ServiceTime2, .ServiceTime3, .PollAmountIncludesRefund, .StoreRefund, .PollAmountIncludesCount, .TranslateUsingItem, .UsePriceLevel, .UseTransactionID, .TransferControlInfoOtherInfo1, .TransferControlInfoOtherInfo2, .TransferControlInfoOtherInfo3, .TranslateUsingClerk, .LoyaltyType, .TranslateItemCovers, .ItemTaxExemptCode, .TimeAttendanceUsePayRate, .TimeAttendanceUseJobCode, .ServiceMethod, .TaxPositive, .SplitSalesQueue, .AttendanceClerkSetup, .MinVersion, tx, 0, False)
            End With
            If returnValue > 0 Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue > 0
    End Function

    ''' <summary>
    ''' Writes entity and status details through a single replace query, with no separate delete
    ''' step.
    ''' </summary>
    Public Function UpdateEntityAndStatus(entityAndStatus As Brinofen.BusinessObjects.EntityAndStatus) As Boolean
        Dim returnValue As Integer = -1

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            With entityAndStatus
                returnValue = qryRENVATECEntityStatus_Replace(.EntityID, .Entity, .EntityTypeID, .OwnerEntityID, .Currency, .CurrentFiscalYear, .CurrentStartDate, .CurrentEndDate, .CurrentPeriodNo, tx, 0, False)
            End With
            ' The commit happens whenever no exception occurs, even if the replace returned 0 or
            ' less. In that case the method still returns False to the caller.
            CommitTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        ' True only for a positive count from the replace. Because returnValue starts at -1, a
        ' swallowed exception before the replace returned also gives False.
        Return returnValue > 0
    End Function

    ''' <summary>
    ''' Replaces all control info rows with the list's contents. Every insert must return a positive
    ''' count for the commit, and an empty list commits an empty table.
    ''' </summary>
    Public Function ReplaceControlInfo(controlInfoList As Brinofen.BusinessObjects.ControlInfoList) As Boolean
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            qryRENVATECControlInfo_DeleteAll(tx, 0, False)
            For Each controlInfo As Brinofen.BusinessObjects.ControlInfo In controlInfoList
                With controlInfo
                    returnValue = returnValue AndAlso qryRENVATECControlInfo_Insert(.ControlInfoID, .ControlInfo, .ControlInfoSystemCode, .SortOrder, .InCashup, .InKPISnapshot, .GLAccountNo, .IncludeUnpaidItem, .ReportGroup, .ManualControl, tx, 0, False) > 0
                End With
            Next
            ' Any failed insert rolls the whole set back, so the table is never left holding only
            ' part of the list.
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces all control info system code rows with the list's contents. Each row carries just
    ''' its ID and code, and the whole set is committed or rolled back together.
    ''' </summary>
    Public Function ReplaceControlInfoSystemCode(ControlInfoSystemCodeList As Brinofen.BusinessObjects.ControlInfoSystemCodeList) As Boolean
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            qryRENVATECControlInfoSystemCode_DeleteAll(tx, 0, False)
            For Each controlInfoSystemCode As Brinofen.BusinessObjects.ControlInfoSystemCode In ControlInfoSystemCodeList
                With controlInfoSystemCode
                    returnValue = returnValue AndAlso qryRENVATECControlInfoSystemCode_Insert(.ControlInfoSystemCodeID, .ControlInfoSystemCode, tx, 0, False) > 0
                End With
            Next
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces users, groups, group membership and entity-user links as one unit. Either all four
    ''' sets change together, or none do if an insert adds no row or an exception reaches the Catch.
    ''' </summary>
    Public Function ReplaceAllUserInfo(userList As Brinofen.BusinessObjects.FullUserList, groupList As Brinofen.BusinessObjects.GroupList, groupUserList As Brinofen.BusinessObjects.GroupUserList, entityUsers As Brinofen.BusinessObjects.EntityUserList) As Boolean
        ' Shared by all four insert loops. Once any insert in any loop fails, every later insert
        ' in all four loops is skipped, and the transaction is rolled back.
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            ' All four tables are emptied before anything is inserted. Memberships are deleted
            ' first, then users, groups and entity-user links.
            qryRENVATECGroupUser_DeleteAll(tx, 0, False)
            qryRENVATECUser_DeleteAll(tx, 0, False)
            qryRENVATECGroup_DeleteAll(tx, 0, False)
            EntityUserData.qryRENVATECEntityUser_DeleteAll(tx, 0, False)
            ' Users are inserted before groups, and both before memberships, so by the time each
            ' membership row is written, the user and group rows it names have already been added
            ' in this transaction. A list that is `Nothing` makes `For Each` throw, which is
            ' handled by the Catch.
            For Each user As Brinofen.BusinessObjects.FullUser In userList
                With user
                    returnValue = returnValue AndAlso qryRENVATECUser_Insert(.UserID, .UserName, .UserPassword, .EntityID, .EntityTypeID, .Title, .FirstName, .MiddleName, .LastName, .Address1, .Address2, .City, .State, .PostCode, .Country, .Telephone, .Fax, .MailAddress1, .MailAddress2, .MailCity, .MailState, .MailPostCode, .MailCountry, .JobTitle, .Rank, .Status, .User_Email, .Mobile, .DateOfBirth, .IDNumber, .EmployeeID, .POSIDName, .IsSplashHidden, .POSPswd, .Since, .Type, .DivisionID, .DepartmentID, .JobTitleID, .TeamID, .EmployeeNumber, .LanguageId, .LongDateFormat, .ShortDateFormat, .TimeZoneOffsetHours, .EmergencyContact, .EmergencyRelationship, .EmergencyPhone, .EmergencyMobile, .CultureID, .WebSiteID, String.Empty, .POSClockId, tx, 0, False) > 0
                End With
            Next
            For Each group As Brinofen.BusinessObjects.Group In groupList
                With group
                    returnValue = returnValue AndAlso qryRENVATECGroup_Insert(.GroupID, .GroupName, .Description, .SpecialCode, .Usage1, .Usage2, .Usage3, .Usage4, .Usage5, .Preference1, .Preference2, .Preference3, .Preference4, .Preference5, .ParentGroupID, tx, 0, False) > 0
                End With
            Next
            ' Each membership links a group ID to a user ID, and both come from the lists inserted
            ' above.
            For Each groupUser As Brinofen.BusinessObjects.GroupUser In groupUserList
                With groupUser
                    returnValue = returnValue AndAlso qryRENVATECGroupUser_Insert(.GroupUserID, .GroupID, .UserID, tx, 0, False) > 0
                End With
            Next
            For Each entityUser As Brinofen.BusinessObjects.EntityUser In entityUsers
                ' Entity-user links go through `EntityUserData`, whose delete also ran in this
                ' same transaction. They are inserted last, after users exist.
                returnValue = returnValue AndAlso EntityUserData.qryRENVATECEntityUser_Insert(entityUser.EntityID, entityUser.UserID, entityUser.IsDefault, False, tx, 0, False) > 0
            Next
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            ' The result is forced to False, so a swallowed exception never reports success even
            ' if every insert before it succeeded.
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces the currency row. Success here is a count greater than -1, so an insert count of 0
    ''' is committed and the method returns True, unlike the other single-row methods where 0 rolls
    ''' back.
    ''' </summary>
    Public Function ReplaceAllCurrencyInfo(currencyInfo As Brinofen.BusinessObjects.CurrencyInfo) As Boolean
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            ' Clears the currency table inside the transaction, so a rollback restores whatever it
            ' held before.
            qryRENVATECCurrency_DeleteAll(tx, 0, False)
            With currencyInfo
                returnValue = qryRENVATECCurrency_Insert(.CurrencyID, .CurrencyCode, .Title, .ConversionRate, .ReportingRate, .Symbol, .DenominatonCode, .Format, .DecimalSep, .ThousandsSep, .DenominationSet, .MinorSymbol, tx, 0, False) > -1
            End With
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Replaces the system row through `SystemService`, passing it the transaction so that the
    ''' delete and insert commit or roll back together.
    ''' </summary>
    Public Function ReplaceAllSystemInfo(mxSystem As Brinofen.BusinessObjects.MxSystem) As Boolean
        Dim returnValue As Boolean = True

        Dim tx As System.Data.SqlClient.SqlTransaction
        tx = BeginTransaction("", IsolationLevel.ReadCommitted)

        Try
            ' Runs under the transaction opened above, so this delete is undone if the insert
            ' result or an exception causes a rollback.
            SystemService.DeleteAll(tx)
            ' The result is True only when the insert returns a positive count. returnValue is set
            ' to False when the exception policy swallows an error.
            returnValue = SystemService.Insert(mxSystem, tx) > 0
            If returnValue Then CommitTransaction(tx) Else RollbackTransaction(tx)
        Catch ex As Exception
            RollbackTransaction(tx)
            returnValue = False

            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw
            End If
        End Try

        Return returnValue
    End Function

End Module
