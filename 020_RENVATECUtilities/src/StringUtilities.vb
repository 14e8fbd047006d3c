Public Class StringUtilities

       <CLSCompliant(False)>
       Public Shared Function GetListFromCSV(Of T As IConvertible)(ByVal commaSeparatedValues As String) As List(Of T)
           Dim list As List(Of T) = New List(Of T)
           Dim values() = commaSeparatedValues.Split(CChar(","))

           For Each element As String In values
               list.Add(CType(Convert.ChangeType(element, GetType(T)), T))
           Next

           Return list
       End Function

       ''' <summary>
       ''' Truncates a string value to the given number of characters.
       ''' </summary>
       ''' <param name="word">The original string value.</param>
       ''' <param name="length">The number of characters to restrict the truncated value to.</param>
       ''' <returns>A string.</returns>
       Public Shared Function TruncateWord(ByVal word As String, ByVal length As Integer) As String
           Dim truncated As String = ""

           ' make sure we aren't passed a null value
           If Not word Is Nothing Then
               If word.Length() > length Then
                   truncated = word.Substring(0, length)
               Else
                   truncated = word
               End If
           End If

           Return truncated
       End Function

       ''' <summary>
       ''' Checks that a passed string value meets uppercase, lowercase requirements.
       ''' </summary>
       ''' <param name="value">The string value to be tested.</param>
       ''' <param name="checkCase">The case to be checked for, Uppercase or Lowercase</param>
       ''' <returns>A boolean value</returns>
       Public Shared Function CheckStringCase(ByVal value As String, ByVal checkCase As String) As Boolean

           Dim isAllCorrectCase As Boolean = False

           'compare the requested case in lowercase
           Select Case checkCase.ToLower()
               Case "uppercase"
                   Dim isAllUpper As Boolean = True

                   'check each char in the string
                   For i = 0 To value.Length - 1
                       If Not Char.IsUpper(value, i) Then

                           'non-upper case char has been found
                           isAllUpper = False
                           Exit For
                       End If
                   Next

                   If isAllUpper = True Then
                       isAllCorrectCase = True
                       Exit Select
                   End If
               Case "lowercase"
                   Dim isAllLower As Boolean = True

                   'check each char in the string
                   For i = 0 To value.Length - 1
                       If Not Char.IsLower(value, i) Then

                           'non-lower case char has been found
                           isAllLower = False
                           Exit For
                       End If
                   Next

                   If isAllLower = True Then
                       isAllCorrectCase = True
                       Exit Select
                   End If
           End Select

           Return isAllCorrectCase
       End Function
   End Class
