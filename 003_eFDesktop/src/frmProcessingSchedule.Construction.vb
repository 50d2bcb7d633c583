' Holds the form's construction and teardown: two event-raising handler objects are created with
' each instance, the constructor runs the designer setup, and disposal frees the designer
' components before the base form.
Imports eFD_QBHandler
Imports eFDesktop.basQBD
Imports zalvilix.web.package
Imports System.Security.Cryptography
Imports zalvilix.security.common
Imports System.Data.SqlClient

Partial Public Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    Private TimerEnabled As Boolean = False
    Private SyncListCompleted As Boolean = False

    ''' <summary>
    ''' WithEvents lets this form's Handles-clause methods receive this object's events.
    ''' </summary>
    Public WithEvents TXN As eFD_QBHandler.eFQBI_ProcessSchedule = New eFD_QBHandler.eFQBI_ProcessSchedule
    Public WithEvents QBInterface As eFD_QBHandler.QBInterfaceActivity = New eFD_QBHandler.QBInterfaceActivity
    Public SyncGLOnly As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            ' Inside Finally, so the base form is still disposed if freeing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
