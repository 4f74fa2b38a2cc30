''' <summary>
''' Holds program-wide path strings, kernel32 declarations for reading and writing INI profile
''' entries, and the tables that file_info fills: pic_truelen with each record's length and pic_tag
''' with running 2048-aligned offsets.
''' </summary>
Module publicc
    Public sys_path, game_path, app_path, me_path As String
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public tag_n(3) As Long
    Public pic_tag(1540) As Long
    Public pic_truelen(1540) As Long
End Module
