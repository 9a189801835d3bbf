' Declares the designer-side half of TimingForm: the menus, toolbar, status bar, context menus and
' cam-angle inputs, plus the private state the form keeps for a timing table. The constructor
' builds the controls. The Dispose override releases the designer component container before
' handing off to the base form. The fields below the controls hold selection, undo/redo, file
' metadata and the loaded data, and all start at their language defaults unless they have an
' initializer.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TimingForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers, such as the status label and PrintDocument below, run before this body,
    ''' so they already exist when InitializeComponent runs. Every WithEvents control field stays
    ''' Nothing until InitializeComponent assigns it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form still frees its window handle and child controls
        ' even if disposing the container throws.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched. components can also be Nothing when the designer never
            ' created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same flag lets the base Form decide how much of its own cleanup to do.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, any handler declared with a Handles clause on one of these fields is
    ''' detached from the old object and attached to the new one whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ChangeValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The three context menus each have their own copy and paste items rather than sharing one
    ''' pair, so each item needs its own handler or its own Handles entry.
    ''' </summary>
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InsertColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The main menu items use letter suffixes such as EditE and UndoU. They are distinct fields
    ''' from the same-named context-menu and toolbar items.
    ''' </summary>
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
    ''' <summary>
    ''' Visual Basic identifiers are case-insensitive, so the ComboBox and Button suffixes are what
    ''' keep these two names from colliding.
    ''' </summary>
    Friend WithEvents ValueSetToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ValuesetToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DecreaseToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents IncreaseToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents MagnificationsToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WriteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents VerifyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents InfoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents CloseCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SaveDateToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PreviewVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageSettingUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, which matches the type of _openCamAngle and
    ''' _closeCamAngle, so values can move between them without conversion.
    ''' </summary>
    Friend WithEvents CamCloseNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents CamOpenNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' This is public, so other forms can change the highlight color. It defaults to Gray.
    ''' </summary>
    Public tableSelectColorTiming As System.Drawing.Color = Color.Gray

    ''' <summary>
    ''' These counters start at 0 as plain Integer fields.
    ''' </summary>
    Private tableUndoHistory As Integer
    Private tableRedoHistory As Integer
    ''' <summary>
    ''' The array is Nothing until it is allocated, so it must be sized before any column index is
    ''' read or written.
    ''' </summary>
    Private Select_Col As Boolean()
    Private Select_Row As Boolean
    Private r_old As Integer
    Private t_old As Integer
    Private cell_color_flag As Boolean
    Private refreshDisable As Boolean
    ''' <summary>
    ''' Because this is not declared WithEvents, no Handles clause can bind to its events. Handlers
    ''' must be attached with AddHandler, and the field is Nothing until something assigns it.
    ''' </summary>
    Public DataGridViewUserControl1 As DataGridViewUserControl

    ''' <summary>
    ''' Fields declared with Dim at class level are Private. This label is created once per form
    ''' instance, before the constructor body runs.
    ''' </summary>
    Dim childToolStripStatuslabel As New ToolStripStatusLabel
    ''' <summary>
    ''' The PrintDocument is created directly as a field rather than through the designer container,
    ''' and there is one per form instance.
    ''' </summary>
    Dim pd As New System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' The String fields in this group start as Nothing, not as empty strings, until they are
    ''' assigned, so comparisons and length checks must allow for Nothing.
    ''' </summary>
    Dim _dataType As Integer
    Dim _saveFlag As Boolean
    Dim _typestring As String
    Dim _filename As String
    Dim _fullpathname As String
    Dim _comment As String
    Dim _writedate As String
    Dim _savedate As String
    Dim _version As String
    Dim _model As String
    ''' <summary>
    ''' Typed as System.Array, this field can hold an array of any element type or rank. Element
    ''' access without a cast goes through GetValue/SetValue or late binding.
    ''' </summary>
    Dim _maindata As System.Array
    ''' <summary>
    ''' These are Decimal to match the cam NumericUpDown controls.
    ''' </summary>
    Dim _openCamAngle As Decimal
    Dim _closeCamAngle As Decimal

    ''' <summary>
    ''' These three cell colors are private defaults: DarkGray, LightGray and Red.
    ''' </summary>
    Dim CellColorHidden As Color = Color.DarkGray
    Dim CellColorLock As Color = Color.LightGray
    Dim CellColorSelect As Color = Color.Red
    ''' <summary>
    ''' This is public and an Integer rather than a Boolean, so other code can read or set it, and
    ''' it can hold values other than 0 and 1. It starts at 0.
    ''' </summary>
    Public writedmap As Integer = 0 'マップ書込み中
End Class
