Imports System.Reflection
Imports System.Text

Public Class VersionUtil

   Public Shared Function GetBuild() As String
      ' Build number format is assumed to be major.minor.build.revision
      ' AssemblyVersionAttribute would return a defined AssemblyVersion (only a major, possibly minor number) for this assembly.
      Dim version As Version = Assembly.GetExecutingAssembly.GetName.Version
      Return String.Format("{0}.{1:00}.{2}.{3}", version.Major, version.Minor, version.Build, version.MinorRevision)
   End Function

   Public Shared Function GetAppVersion() As String
      Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
      Dim buildNum As String = GetBuild()

      Dim versNum As String = buildNum

      Dim aInfoVerAttributes() As Object = executingAssembly.GetCustomAttributes(GetType(AssemblyInformationalVersionAttribute), False)
      ' Only the first informational attribute is read; with none, or with text equal to the build
      ' string, versNum stays the build string.
      If aInfoVerAttributes.Length > 0 AndAlso versNum <> DirectCast(aInfoVerAttributes(0), AssemblyInformationalVersionAttribute).InformationalVersion Then
         versNum = DirectCast(aInfoVerAttributes(0), AssemblyInformationalVersionAttribute).InformationalVersion
      End If

      Dim sb As StringBuilder

      sb = New StringBuilder
      sb.AppendFormat("The Retail Operating System" & vbCrLf & "by ObleTia Pty Ltd  Copyright (C) 2000-{0:yyyy}" & vbCrLf, DateTime.Now)
      sb.AppendFormat("Version: {0}", versNum)
      If versNum <> buildNum Then
         sb.AppendFormat("  Build: {0}", buildNum)
      End If

      Return sb.ToString

   End Function

End Class
