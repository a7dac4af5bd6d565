' Stand-in for DAO's DBEngine (a COM library that Linux lacks): the program only creates one.
Namespace Global.DAO
    Public Class DBEngine
    End Class
End Namespace
