''' <summary>
''' Does the calling program's part: ActualizaBDCnt.exe cnnBDCnt [cnnBDOpe] upgrades the company
''' database and prints what AutVerCnt returns ("False" once all 14 steps are done).
''' </summary>
Module modActualizaBDCnt
    Sub Main(ByVal strArgs() As String)
        Dim strcnnBDOpe As String = strArgs(0)
        If strArgs.Length > 1 Then
            strcnnBDOpe = strArgs(1)
        End If
        Console.WriteLine(New claActBDCnt().AutVerCnt(strArgs(0), strcnnBDOpe))
    End Sub
End Module
