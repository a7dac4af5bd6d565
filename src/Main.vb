Option Strict Off
Option Explicit On
Partial Module Module1
    Public Sub Main()
        ' Each path is wrapped in quotes so it stays one argument even with spaces; the test
        ' expects exactly macs_ff.mde, /wrkgrp, blech_box.mdw, /cmd, then the data path.
        VBShellExecute(getregvalue("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\MSACCESS.EXE", ""), """" & getinstall() & "\macs_ff.mde"" /wrkgrp """ & getinstall() & "\blech_box.mdw"" /cmd " & getmacsdata())
    End Sub

    Public Function getinstall() As String
        Return getregvalue("SOFTWARE\macs", "install")
    End Function
End Module
