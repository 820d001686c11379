' Stand-in for the Visual Basic runtime's GetObject(, class) where there is no COM (Mono on Linux).
' Windows keeps a running object table that GetObject with no path reads. Here a stand-in host
' (stubs/Excel, stubs/PowerMILL) registers the instance it is when it is created, under its ProgId,
' in the application domain's data ("RunningObject:" & ProgId), and clears it when it quits.
' App.vbproj compiles this file in only when not built on Windows, so the library's unqualified
' GetObject calls resolve to this module before Microsoft.VisualBasic.Interaction.GetObject.
Friend Module RunningObjectTable

    Friend Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If Not String.IsNullOrEmpty(PathName) Then Return Interaction.GetObject(PathName, [Class])
        Dim running As Object = AppDomain.CurrentDomain.GetData("RunningObject:" & [Class])
        ' 429: "Cannot create ActiveX component.", as the runtime raises when none runs.
        If running Is Nothing Then Err.Raise(429)
        Return running
    End Function

End Module
