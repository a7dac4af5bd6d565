' Reads a string value from a key under HKEY_LOCAL_MACHINE, gets a data-file path from the first
' row of the bbenutzer table in a Jet database, and launches a file through the Win32 ShellExecute
' API. The three functions share no state, and each opens and closes its own registry key or
' database connection.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.Data.OleDb
Partial Module Module1
    ''' <summary>
    ''' The ANSI entry point is used, so the strings are marshalled as single-byte LPStr; a return
    ''' value above 32 means success.
    ''' </summary>
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpOperation As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFile As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpParameters As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Returns Nothing when the value name is missing under an existing key, because GetValue
    ''' yields Nothing and CType passes it through.
    ''' </summary>
    Public Function getregvalue(ByVal NameKey As String, ByVal NameValue As String) As String

        Dim key As RegistryKey
        Dim Wert As String
        ' The subkey must exist, because OpenSubKey returns Nothing otherwise and the next line
        ' then throws.
        key = Registry.LocalMachine.OpenSubKey(NameKey)
        Wert = CType(key.GetValue(NameValue), String)
        key.Close()
        getregvalue = Wert


    End Function

    Public Function getmacsdata() As String
        Dim myConnectionV As OleDbConnection
        Dim myAdapter As OleDbDataAdapter
        Dim myDsv As DataSet
        Dim myDataViewV As DataView
        Dim V_datenpfad As String
        ' Both the .mde database and the .mdw workgroup file must be in the folder that
        ' getinstall() returns.
        myConnectionV = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & getinstall() & "\macs_ff.mde; Jet OLEDB:System Database=" & getinstall() & "\blech_box.mdw; User Id=blech box; Password=YOUR_PASSWORD")

        myDsv = New DataSet
        ' Open sits outside the Try, so a failed open skips the Finally, while the Finally still
        ' closes the connection if Fill throws.
        myConnectionV.Open()
        Try
            myAdapter = New OleDbDataAdapter("SELECT * FROM bbenutzer", myConnectionV)
            myAdapter.Fill(myDsv, "bbenutzer")
        Finally
            myConnectionV.Close()
        End Try
        myDataViewV = New DataView(myDsv.Tables("bbenutzer"))
        ' Only index 14 of the first row is read, and an empty bbenutzer table makes Item(0)
        ' throw. DBNull and an empty string both fall back to the fixed default path.
        If IsDBNull(myDataViewV.Item(0).Item(14)) Then
            V_datenpfad = ""
        Else
            V_datenpfad = CStr(myDataViewV.Item(0).Item(14))
        End If
        If V_datenpfad = "" Then
            Return "C:\macs\daten\macsdata.mdb"
        Else
            Return V_datenpfad
        End If
    End Function

    Public Function VBShellExecute(ByVal sFile As String, Optional ByVal vArgs As Object = Nothing, Optional ByVal vShow As Object = Nothing, Optional ByVal vInitDir As Object = Nothing, Optional ByVal vVerb As Object = Nothing, Optional ByVal vhWnd As Object = Nothing) As Integer
        ' Returns the value returned by the Win32 api call.

        Dim sArgs As String  ' The space-separated input arguments
        Dim sStartupDir As String ' "Start in..." dir. Default is current dir.
        Dim sVerb As String
        Dim bShow As Integer
        Dim hWnd As Integer


        ' Check for optional variables, set required defaults if needed.
        If IsNothing(vArgs) Then vArgs = vbNullString
        If IsNothing(vShow) Then vShow = vbNormalFocus
        If IsNothing(vInitDir) Then vInitDir = vbNullString
        ' A null verb lets the shell run the file's default action.
        If IsNothing(vVerb) Then vVerb = vbNullString
        If IsNothing(vhWnd) Then vhWnd = 0
        ' Assign the Optional 'Object' Variables to 'strongly-typed' variables
        ' otherwise the Win32Api call will fail.
        hWnd = CInt(vhWnd)
        sVerb = CStr(vVerb)
        sArgs = CStr(vArgs)
        sStartupDir = CStr(vInitDir)
        bShow = CInt(vShow)

        ' For example, VBShellExecute("readme.txt") calls ShellExecute(0, Nothing, "readme.txt",
        ' Nothing, Nothing, vbNormalFocus).
        VBShellExecute = ShellExecute(hWnd, sVerb, sFile, sArgs, sStartupDir, bShow)

    End Function

End Module
