Imports System.Windows.Forms
Imports Brinofen.POS.Common

''' <summary>
''' Topmost dialog listing failed tills with a blinking ERROR label.
''' </summary>
Public Class ComprisPOSMessage

    Private _documentLink As String

    Public Sub New(title As String, message As String, documentLink As String, documentLinkText As String, terminalList As List(Of Short))

        InitializeComponent()

        ' An empty title keeps the designer title; the log still records it as given.
        If Not String.IsNullOrEmpty(title) Then
            Me.Text = title
        End If
        Me.rtbPOSMessage.Text = message
        If Not String.IsNullOrEmpty(documentLink) Then
            Me._documentLink = documentLink
            Me.LinkDocument.Text = If(String.IsNullOrEmpty(documentLinkText), "Troubleshoot", documentLinkText)
            Me.LinkDocument.Visible = True
        Else
            Me.LinkDocument.Visible = False
        End If

        'Log an info event that the error message dialog was opened
        modLiveLink.LogEvent(EventLogEntryType.Information, "The Compris error message dialog has been opened. Title:{0}", title)

        ' Load the terminal list as nodes in the tree view
        If terminalList IsNot Nothing AndAlso terminalList.Count > 0 Then
            For Each terminal As Short In terminalList
                'Log the warning message for the terminal
                modLiveLink.LogEvent(EventLogEntryType.Warning, "Compris SOD/EOD error occurred for terminal #{0}", terminal)

                ' Nodes(0) is the designer's "Error Terminals" root. Terminal 7 gets key "7" and
                ' text "POS #7"; duplicates become separate nodes.
                Me.treeViewTerminals.Nodes(0).Nodes.Add(terminal.ToString, "POS #" & CInt(terminal))
            Next
        Else
            ' A missing or empty list is shown as all terminals.
            Me.treeViewTerminals.Nodes(0).Nodes.Add("0", "All Terminals")
        End If

        ' Expand the tree items
        Me.treeViewTerminals.ExpandAll()

    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click

        Me.Close()

    End Sub

    Private Sub linkDocument_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkDocument.LinkClicked

        Try
            Process.Start(Me._documentLink, String.Empty)

            ' Set the TopMost to False as the file opened may need
            ' to be on top of the error message on some machines
            Me.TopMost = False
        Catch ex As IO.FileNotFoundException
            ' Keep the specific catch before the general one, or it never runs.
            Windows.Forms.MessageBox.Show(String.Format("Could not find file: {0}", _documentLink), "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(String.Format("Error occurred trying to open file: {0}", _documentLink), "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Each 700 ms tick flips visibility, so one blink cycle takes 1.4 s.
    ''' </summary>
    Private Sub TimerError_Tick(sender As Object, e As EventArgs) Handles TimerError.Tick

        If Me.LabelError.Visible Then
            Me.LabelError.Visible = False
        Else
            Me.LabelError.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Logged on every close, from the OK button or the close box.
    ''' </summary>
    Private Sub ComprisPOSMessage_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        'Log that the error message dialog was closed
        modLiveLink.LogEvent(EventLogEntryType.Information, "The Compris error message dialog has been closed")

    End Sub

End Class
