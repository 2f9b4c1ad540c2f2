''' <summary>
''' Holds an HTTP user name and password as project-wide shared fields, both Nothing until assigned.
''' </summary>
Module Globals

    Public _httpUserName As String
    Public _httpPassword As String

End Module
