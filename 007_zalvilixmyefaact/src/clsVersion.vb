' Parses a dotted version string into up to four integer parts and keeps the text and the parts
' side by side. Setting Version, or constructing with non-blank text, runs LoadVersion to refresh
' every part. Setting a single part changes only that part and never rewrites the Version text, so
' the two can drift apart. A part that is absent from the text reads as -1.
Imports System.Data.SqlClient
Public Class clsVersion
    Private proVersion As String = String.Empty
    Private proVersionMajor As Integer = -1
    Private proVersionMinor1 As Integer = -1
    Private proVersionMinor2 As Integer = -1
    Private proVersionMinor3 As Integer = -1

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Blank or whitespace-only text skips parsing, which leaves Version empty and every part at
    ''' -1.
    ''' </summary>
    Public Sub New(VersionText As String)
        If Trim(VersionText).Length > 0 Then
            proVersion = VersionText
            LoadVersion()
        End If
    End Sub

    Public Property Version As String
        Get
            Return proVersion
        End Get
        Set(value As String)
            proVersion = value
            LoadVersion()
        End Set
    End Property

    Private Sub LoadVersion()
        proVersionMajor = -1
        proVersionMinor1 = -1
        proVersionMinor2 = -1
        proVersionMinor3 = -1
        If Trim(proVersion).Length = 0 Then Exit Sub
        Dim BaseArray() As String = proVersion.Split(".")
        Dim I As Integer
        For I = 0 To BaseArray.Length - 1
            Select Case I
                Case 0
                    proVersionMajor = BaseArray(I)
                Case 1
                    proVersionMinor1 = BaseArray(I)
                Case 2
                    proVersionMinor2 = BaseArray(I)
                Case 3
                    proVersionMinor3 = BaseArray(I)
            End Select
        Next


    End Sub

    Public Property VersionMajor As Integer
        Get
            Return proVersionMajor
        End Get
        Set(value As Integer)
            proVersionMajor = value
        End Set
    End Property

    Public Property VersionMinor1 As Integer
        Get
            Return proVersionMinor1
        End Get
        Set(value As Integer)
            proVersionMinor1 = value
        End Set
    End Property

    Public Property VersionMinor2 As Integer
        Get
            Return proVersionMinor2
        End Get
        Set(value As Integer)
            proVersionMinor2 = value
        End Set
    End Property

    Public Property VersionMinor3 As Integer
        Get
            Return proVersionMinor3
        End Get
        Set(value As Integer)
            proVersionMinor3 = value
        End Set
    End Property

End Class
