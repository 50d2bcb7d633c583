' Declares an empty public class with no members.
Imports zalvilix.sql.Connection
Imports System.Data.SqlClient

Public Class clsFilePortal

End Class
