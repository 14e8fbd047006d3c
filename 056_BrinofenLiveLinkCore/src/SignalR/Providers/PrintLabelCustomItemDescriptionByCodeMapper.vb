' Parses a semicolon-separated list of code=description pairs from the LiveLink configuration into
' a case-insensitive lookup. When a print request's ItemCode matches a stored code, its mapped
' description replaces the request's ItemDescription. TryParseMappings must run first, because
' until it does every lookup falls back to the request's own description.
Imports System.Collections.Generic
Imports Brinofen.LiveLink.Core.SignalR.Models
Imports Brinofen.POS.Common
Imports System

Namespace SignalR.Providers
    Public Class PrintLabelCustomItemDescriptionByCodeMapper

        Private ReadOnly _mappings As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)

        Public Function TryParseMappings() As Boolean
            If String.IsNullOrWhiteSpace(LiveLinkConfiguration.PrintLabelCustomItemDescriptionByCodeMapping) Then
                Return True
            End If

            Try
                Dim entries() As String = LiveLinkConfiguration.PrintLabelCustomItemDescriptionByCodeMapping.Split(";"c)

                For Each entry In entries
                    If String.IsNullOrWhiteSpace(entry) Then
                        Continue For
                    End If

                    ' An entry such as "4011" or "4011=A=B" fails the whole parse, yet pairs
                    ' stored before it stay in the map.
                    Dim items() As String = entry.Split("="c)
                    If items.Length <> 2 OrElse
                            String.IsNullOrWhiteSpace(items(0)) OrElse
                            String.IsNullOrWhiteSpace(items(1)) Then

                        Return False
                    End If

                    ' A repeated code overwrites the earlier one, so "4011=A;4011=B" maps 4011 to
                    ' B.
                    _mappings(items(0)) = items(1)
                Next

                Return True

            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function LookupItemDescription(request As PrintLabelRequest) As String
            Dim matchedItemDescription As String = Nothing
            ' Codes match regardless of case, and with no match the request's own description is
            ' returned.
            If _mappings.TryGetValue(request.ItemCode, matchedItemDescription) Then
                Return matchedItemDescription
            End If
            Return request.ItemDescription
        End Function

        Public Function LookupItemDescriptionForContext(request As PrintLabelRequest)

            Return LookupItemDescription(request)

        End Function

    End Class
End Namespace
