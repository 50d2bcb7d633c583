' Declares the controls of a processing-schedule window (toolbars, a link label, a text box and
' grid columns for settings, schedule periods and contracts) together with per-instance session
' fields and public fields that other code can set or read on a form instance.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class bind to these controls' events through Handles
    ''' clauses, and Friend exposes each control to the rest of the assembly.
    ''' </summary>
    Friend WithEvents eFCheckup As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents FormHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnmenuClose As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' These three columns pair two text columns with one check-box column.
    ''' </summary>
    Friend WithEvents SettingTypeLabel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SettingType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SettingValue As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents HelpURL As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsStatus As System.Windows.Forms.ToolStrip
    Friend WithEvents btnAddEOM As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnAddEOW As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' This check-box column is separate from the text columns that follow, which show schedule
    ''' period fields such as ID, dates, status and sync dates.
    ''' </summary>
    Friend WithEvents chkBox As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ProcessScheduleID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PeriodStartDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PeriodEndDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PeriodStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QBImportDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents eFCommit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents timer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents userlogdetail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GLSyncDate As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' These columns carry contract flags, descriptions, list IDs, period details and original
    ''' selection and amount values.
    ''' </summary>
    Friend WithEvents ContractHasSchedule As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ContractIsInvoiced As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ContractDesc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContractListID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CNListID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PScheduleID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PStartDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PEndDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OriginalContractSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents OriginalFPAmount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents scheduleDate As System.Windows.Forms.TextBox

    ''' <summary>
    ''' The field shares its type's name, so an unqualified Exception used as a value inside this
    ''' class refers to this field.
    ''' </summary>
    Private Exception As Exception
    ''' <summary>
    ''' Both dates default to Date.MinValue until assigned.
    ''' </summary>
    Private SessionStart, SessionEnd As Date
    ''' <summary>
    ''' This is a String rather than a Boolean, so it starts as Nothing.
    ''' </summary>
    Private ShowReceiptButton As String

    Private MaxSessID As Integer

    ''' <summary>
    ''' PeriodCancelled starts False, and zipcnt starts at zero.
    ''' </summary>
    Public PeriodCancelled As Boolean

    Public zipcnt As Integer
    Public MyFolder As String

    ''' <summary>
    ''' username stays Nothing until a caller assigns it.
    ''' </summary>
    Public username As String
End Class
