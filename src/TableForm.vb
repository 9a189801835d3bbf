' Declares the designer-managed half of a Windows Forms window built around a data table: a menu
' strip, a toolbar, three context menus, a status strip, a timer and a split container. It also
' holds per-window state for undo and redo snapshots, row and column selection, monitoring totals,
' zoom, the saved placement of up to four child windows, printing, and text metadata. The
' constructor first builds the controls through InitializeComponent and only then adjusts toolbar
' items. It must run in that order, because ToolStrip1 is empty until InitializeComponent fills
' it.
Imports System.Threading
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form still releases its window handle and controls
        ' even if disposing the component container throws.
        Try
            ' When the runtime finalizes the form, disposing is False, so managed components are
            ' left alone and only the base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are declared WithEvents so that handlers marked with Handles attach to them
    ''' automatically. Assigning a new object to one of these fields moves those handlers to the new
    ''' object.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ChangeValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can update controls
    ''' without Invoke.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents EditEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PastePToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnigmaNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerifyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FileFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropertyPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MapnameToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents WriteDateToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel6 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CommentToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents UndoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RedoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PasteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ValueSetToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ValuesetToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DecreaseToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents IncreaseToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents MagnificationsToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WriteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerifyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MonitorToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FitToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents InfoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZoomInToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZoomOutToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents CloseCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DwellToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GraphToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DwellToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SaveDateToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PreviewVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageSettingUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Subform2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Subform2ToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Subform3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Subform3ToolStripButton As System.Windows.Forms.ToolStripButton


    ''' <summary>
    ''' Each element of this jagged array can hold one complete two-dimensional Decimal grid. The
    ''' outer array stays Nothing until it is sized with ReDim, and the two Integer counters below
    ''' start at 0.
    ''' </summary>
    Private tableUndo()(,) As Decimal
    Private tableUndoHistory As Integer
    Private tableRedoHistory As Integer

    ''' <summary>
    ''' Each array holds one Boolean per column or row index. Both stay Nothing until they are
    ''' allocated, so code that indexes them before allocation throws NullReferenceException.
    ''' </summary>
    Private Select_Col() As Boolean
    Private Select_Row() As Boolean

    Private r_old As Integer
    Private t_old As Integer


    Private cell_color_flag As Boolean

    ''' <summary>
    ''' A Dim at class level in a class is Private, like the fields around it. Each count is a
    ''' ULong, so it cannot go negative and it tops out at 18446744073709551615.
    ''' </summary>
    Dim monitor_total(,) As Decimal
    Dim monitor_count(,) As ULong
    Private monitor_flag As Boolean

    ''' <summary>
    ''' This flag starts False.
    ''' </summary>
    Dim refreshDisable As Boolean

    ''' <summary>
    ''' The zoom flag starts False and the size starts at 0 until other code assigns them.
    ''' </summary>
    Private tableForm_zoom As Boolean
    Private zoom_size As Integer


    ''' <summary>
    ''' These public members are plain fields, not WithEvents, so Handles clauses cannot bind to
    ''' them. They stay Nothing until other code assigns them.
    ''' </summary>
    Public DataGridViewUserControl1 As DataGridViewUserControl
    Public label1 As Label
    Public label2 As Label

    ''' <summary>
    ''' These are four groups of left, top, width and height for four child windows, all starting at
    ''' 0. Because they are public, other code can read or set them directly.
    ''' </summary>
    Public chartForm_x As Integer = 0
    Public chartForm_y As Integer = 0
    Public chartForm_w As Integer = 0
    Public chartForm_h As Integer = 0
    Public dwellForm_x As Integer = 0
    Public dwellForm_y As Integer = 0
    Public dwellForm_w As Integer = 0
    Public dwellForm_h As Integer = 0
    Public subForm2_x As Integer = 0
    Public subForm2_y As Integer = 0
    Public subForm2_w As Integer = 0
    Public subForm2_h As Integer = 0
    Public subForm3_x As Integer = 0
    Public subForm3_y As Integer = 0
    Public subForm3_w As Integer = 0
    Public subForm3_h As Integer = 0
    ''' <summary>
    ''' Field initializers run before the body of New, so this label and the PrintDocument below
    ''' already exist when InitializeComponent is called.
    ''' </summary>
    Private childToolStripStatuslabel As New ToolStripStatusLabel
    ''' <summary>
    ''' Each child-window reference starts as Nothing, so code must check for Nothing before using
    ''' it.
    ''' </summary>
    Private frmMDIchart As ChartForm = Nothing
    Private frmMDIdwell As dwellForm = Nothing
    Private frmMDIsubform2 As SubTable2Form = Nothing
    Private frmMDIsubform3 As SubTable3Form = Nothing

    Private pd As New System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' These strings start as Nothing rather than as empty strings, so string methods called on
    ''' them before assignment throw.
    ''' </summary>
    Private _typestring As String
    Private _comment As String
    Private _writedate As String
    Private _savedate As String

    Private _version As String
    Private _model As String
    ''' <summary>
    ''' A field typed as System.Array accepts an array of any rank and any element type. To read
    ''' elements with their real type, code must first cast it to a concrete array type.
    ''' </summary>
    Private _subdata As System.Array
    Private _subdata2 As System.Array
    Private _subdata3 As System.Array

    Public writedmap As Integer = 0

    ''' <summary>
    ''' A new instance runs InitializeComponent first, then walks the toolbar items that
    ''' InitializeComponent added.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' TableForm.resx holds texts only, no images, so a toolbar button without an image shows
        ' its text.
        For Each item As ToolStripItem In ToolStrip1.Items
            ' The condition uses And rather than AndAlso, so both sides are evaluated each time,
            ' and reading Image has no side effect here. For example, an item set to Image with no
            ' image switches to Text. An item set to ImageAndText with no image is left unchanged,
            ' and so is an item already set to Text.
            If item.DisplayStyle = ToolStripItemDisplayStyle.Image And item.Image Is Nothing Then
                item.DisplayStyle = ToolStripItemDisplayStyle.Text
            End If
        Next
    End Sub
End Class
