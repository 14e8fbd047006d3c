Namespace My.Resources

    ''' <summary>
    ''' The part's resources, embedded from the files in My Project/Resources: the PddFiles COM DLL
    ''' that ComprisInterop registers, and the schema ComprisActiveMessages checks its XML file
    ''' against.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property PddFiles As Byte()
            Get
                Using stream As IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream("PddFiles.dll"), copy As New IO.MemoryStream
                    stream.CopyTo(copy)
                    Return copy.ToArray()
                End Using
            End Get
        End Property

        Friend ReadOnly Property ComprisActiveMessages As String
            Get
                Using reader As New IO.StreamReader(GetType(Resources).Assembly.GetManifestResourceStream("ComprisActiveMessages.xsd"))
                    Return reader.ReadToEnd()
                End Using
            End Get
        End Property

    End Module

End Namespace
