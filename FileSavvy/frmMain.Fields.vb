' Declares the controls and private state of the main Krypton-styled form: toolbar buttons, menu
' and context-menu items, split containers, header groups, a list view with columns, an image
' list, a timer and status-bar progress controls. It also declares a map processor, a print
' object, three Boolean flags and a current flow node. Each control field is Friend WithEvents, so
' any method with a Handles clause naming one of them is wired to that control's events while the
' field holds it. Reassigning such a field moves those handlers from the old object to the new
' one.
Imports System.IO.IsolatedStorage
Imports Melvevan.Libraries.SavvyEngine
Imports Lassalle.Flow

Partial Public Class frmMain
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Friend WithEvents tsbDriveAdded As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so a handler bound through this field
    ''' can update controls without marshalling; it raises nothing until Enabled is set True or
    ''' Start is called.
    ''' </summary>
    Friend WithEvents tmrFlasher As System.Windows.Forms.Timer
    Friend WithEvents tsbDownload As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbLaunch As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lvTaskInfo As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsbVariable As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbLicensing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents khgMap As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents KryptonSplitContainer As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Friend WithEvents khpProperties As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents kscRight As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Friend WithEvents khgLog As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents KryptonPalette As ComponentFactory.Krypton.Toolkit.KryptonPalette
    Friend WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents tsbParser As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCommandPrompt As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPropHelp As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents tsbExtraction As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStore As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsLink As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DisabledToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsNode As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ActionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CompletionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuccessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FailureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblProgress As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' ToolStripProgressBar throws ArgumentOutOfRangeException when Value is set outside Minimum to
    ''' Maximum, so progress figures must be clamped to that range before assignment.
    ''' </summary>
    Friend WithEvents pbTask As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsbDonate As System.Windows.Forms.ToolStripButton

#Region "Variables"
    ''' <summary>
    ''' Private WithEvents, so only this class can bind Handles clauses to the processor's events;
    ''' setting the field to Nothing detaches every such handler.
    ''' </summary>
    Private WithEvents m_oMapProc As cMapProcessor
    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this print object's events; a
    ''' handler for them would need AddHandler.
    ''' </summary>
    Private m_oPrint As Lassalle.PrnFlow.PrnFlow
    ''' <summary>
    ''' These three flags start False, as Visual Basic initialises Boolean fields, and stay so until
    ''' code sets them.
    ''' </summary>
    Private m_bAutomatic As Boolean
    Private m_bCloneToRight As Boolean
    Private m_bFlash As Boolean
    ''' <summary>
    ''' Holds Nothing until a node is assigned, so any use must first test it with IsNot Nothing.
    ''' </summary>
    Private m_oCurrentNode As Lassalle.Flow.Node

#End Region    'Variables

End Class
