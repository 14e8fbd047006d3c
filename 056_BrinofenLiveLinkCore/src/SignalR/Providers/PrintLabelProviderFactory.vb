' Chooses the label printer provider from the configured PrintLabelProvider name, compared
' case-insensitively through ToUpper, so "mrd" yields the MRD provider.
Namespace SignalR.Providers
    Public Class PrintLabelProviderFactory

        Public Shared Function CreateProvider() As IPrintLabelProvider

            Select Case Brinofen.POS.Common.LiveLinkConfiguration.PrintLabelProvider.ToUpper

                Case "MRD"
                    Return New MRDPrintLabelProvider

                Case "FRESHMARX9418"
                    Return New Freshmarx9418PrintLabelProvider

                Case "DCG"
                    Return New DataCodeGeniePrintLabelProvider

                ' An unrecognized name returns Nothing, so callers must check before use.
                Case Else
                    Return Nothing

            End Select

        End Function
    End Class
End Namespace
