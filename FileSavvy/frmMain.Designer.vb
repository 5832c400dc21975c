<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Friend WithEvents sbr As System.Windows.Forms.StatusStrip
    Friend WithEvents stlblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents tsTools As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbFolder As System.Windows.Forms.ToolStripButton
    Friend WithEvents flow As Lassalle.Flow.AddFlow
    Friend WithEvents tsbZip As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbFTP As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbTrash As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbExecute As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEmail As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbClone As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbComplete As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSuccess As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbError As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopyAction As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbFileSystem As System.Windows.Forms.ToolStripButton
    Friend WithEvents pg As System.Windows.Forms.PropertyGrid
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbTimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPrintSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbQuestion As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAlert As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbInput As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStartPoint As System.Windows.Forms.ToolStripButton
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.sbr = New System.Windows.Forms.StatusStrip()
        Me.stlblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.tsTools = New System.Windows.Forms.ToolStrip()
        Me.tsbFile = New System.Windows.Forms.ToolStripButton()
        Me.tsbFolder = New System.Windows.Forms.ToolStripButton()
        Me.flow = New Lassalle.Flow.AddFlow()
        Me.tsbZip = New System.Windows.Forms.ToolStripButton()
        Me.tsbFTP = New System.Windows.Forms.ToolStripButton()
        Me.tsbTrash = New System.Windows.Forms.ToolStripButton()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbExecute = New System.Windows.Forms.ToolStripButton()
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
        Me.tsbEmail = New System.Windows.Forms.ToolStripButton()
        Me.tsbNew = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbClone = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbHelp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbComplete = New System.Windows.Forms.ToolStripButton()
        Me.tsbSuccess = New System.Windows.Forms.ToolStripButton()
        Me.tsbError = New System.Windows.Forms.ToolStripButton()
        Me.tsbCopyAction = New System.Windows.Forms.ToolStripButton()
        Me.tsbMove = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbFileSystem = New System.Windows.Forms.ToolStripButton()
        Me.pg = New System.Windows.Forms.PropertyGrid()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClone = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbTimer = New System.Windows.Forms.ToolStripButton()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPrintSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbQuestion = New System.Windows.Forms.ToolStripButton()
        Me.tsbAlert = New System.Windows.Forms.ToolStripButton()
        Me.tsbInput = New System.Windows.Forms.ToolStripButton()
        Me.tsbStartPoint = New System.Windows.Forms.ToolStripButton()
        Me.tsbDriveAdded = New System.Windows.Forms.ToolStripButton()
        Me.tsbStop = New System.Windows.Forms.ToolStripButton()
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.tsbDownload = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLaunch = New System.Windows.Forms.ToolStripButton()
        Me.tsLabel = New System.Windows.Forms.ToolStripLabel()
        Me.lvTaskInfo = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.tsbVariable = New System.Windows.Forms.ToolStripButton()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbLicensing = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.khgMap = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonSplitContainer = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        Me.khpProperties = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.kscRight = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        Me.khgLog = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonPalette = New ComponentFactory.Krypton.Toolkit.KryptonPalette()
        Me.KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager()
        Me.tsbParser = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbCommandPrompt = New System.Windows.Forms.ToolStripButton()
        Me.btnPropHelp = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.tsbExtraction = New System.Windows.Forms.ToolStripButton()
        Me.tsbStore = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsLink = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DisabledToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsNode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.CompletionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuccessToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FailureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pbTask = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsbDonate = New System.Windows.Forms.ToolStripButton()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.mnuMain.Name = "mnuMain"
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuOpen, Me.SaveToolStripMenuItem, Me.mnuSaveAs, Me.ToolStripSeparator15, Me.mnuPrintSetup, Me.mnuPrintPreview, Me.mnuPrint, Me.ToolStripSeparator6, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Text = "&New"
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Text = "&Open..."
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Text = "&Save"
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Text = "Save &As..."
        Me.mnuPrintSetup.Name = "mnuPrintSetup"
        Me.mnuPrintSetup.Text = "Page Set&up..."
        Me.mnuPrintPreview.Name = "mnuPrintPreview"
        Me.mnuPrintPreview.Text = "Print Pre&view"
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Text = "&Print..."
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Text = "&Edit"
        Me.mnuClone.Name = "mnuClone"
        Me.mnuClone.Text = "&Clone"
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        Me.tsbLicensing.Name = "tsbLicensing"
        Me.tsbLicensing.Text = "&Licensing..."
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "&About..."
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClone})
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbLicensing, Me.ToolStripSeparator11, Me.AboutToolStripMenuItem})
        '
        'tsMain
        '
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbOpen, Me.tsbSave, Me.tsbPrint, Me.toolStripSeparator, Me.tsbExecute, Me.tsbStop, Me.ToolStripSeparator1, Me.tsbDelete, Me.tsbClone, Me.ToolStripSeparator2, Me.tsbComplete, Me.tsbSuccess, Me.tsbError, Me.tsbCopyAction, Me.tsbMove, Me.tsbStore, Me.ToolStripSeparator3, Me.tsbHelp, Me.tsbDonate, Me.ToolStripSeparator4, Me.tsLabel})
        Me.tsMain.Name = "tsMain"
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Text = "New"
        Me.tsbNew.ToolTipText = "New Map"
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Text = "Open"
        Me.tsbOpen.ToolTipText = "Open Map"
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Text = "Save"
        Me.tsbSave.ToolTipText = "Save Map"
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Text = "Print"
        Me.tsbPrint.ToolTipText = "Print Map"
        Me.tsbExecute.Name = "tsbExecute"
        Me.tsbExecute.Text = "Run"
        Me.tsbExecute.ToolTipText = "Run the Map"
        Me.tsbStop.Name = "tsbStop"
        Me.tsbStop.Text = "Stop"
        Me.tsbStop.ToolTipText = "Stop the running Map"
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Text = "Delete"
        Me.tsbDelete.ToolTipText = "Delete the selected items (Del)"
        Me.tsbClone.Name = "tsbClone"
        Me.tsbClone.Text = "Clone"
        Me.tsbClone.ToolTipText = "Clone the selected steps (+)"
        Me.tsbComplete.Name = "tsbComplete"
        Me.tsbComplete.Text = "Complete"
        Me.tsbComplete.ToolTipText = "Link: followed whatever the outcome (Space)"
        Me.tsbSuccess.Name = "tsbSuccess"
        Me.tsbSuccess.Text = "Success"
        Me.tsbSuccess.ToolTipText = "Link: followed on success (S)"
        Me.tsbError.Name = "tsbError"
        Me.tsbError.Text = "Failure"
        Me.tsbError.ToolTipText = "Link: followed on failure (F)"
        Me.tsbCopyAction.Name = "tsbCopyAction"
        Me.tsbCopyAction.Text = "Copy"
        Me.tsbCopyAction.ToolTipText = "Link: copies the file or folder (C)"
        Me.tsbMove.Name = "tsbMove"
        Me.tsbMove.Text = "Move"
        Me.tsbMove.ToolTipText = "Link: moves the file or folder (M)"
        Me.tsbStore.Name = "tsbStore"
        Me.tsbStore.Text = "Store"
        Me.tsbStore.ToolTipText = "Link: stores the value in a variable"
        Me.tsbHelp.Name = "tsbHelp"
        Me.tsbHelp.Text = "Help"
        Me.tsbHelp.ToolTipText = "Help"
        Me.tsbDonate.Name = "tsbDonate"
        Me.tsbDonate.Text = "Donate"
        Me.tsbDonate.ToolTipText = "Donate"
        Me.tsLabel.Name = "tsLabel"
        '
        'tsTools
        '
        Me.tsTools.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsTools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tsTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbStartPoint, Me.tsbFile, Me.tsbFolder, Me.ToolStripSeparator5, Me.tsbZip, Me.tsbExtraction, Me.tsbFTP, Me.tsbTrash, Me.tsbEmail, Me.ToolStripSeparator8, Me.tsbDownload, Me.tsbCommandPrompt, Me.tsbLaunch, Me.tsbParser, Me.ToolStripSeparator9, Me.tsbFileSystem, Me.tsbTimer, Me.tsbQuestion, Me.tsbAlert, Me.tsbInput, Me.ToolStripSeparator10, Me.tsbVariable, Me.tsbDriveAdded})
        Me.tsTools.Name = "tsTools"
        Me.tsTools.ShowItemToolTips = False
        Me.tsTools.AutoSize = False
        Me.tsTools.Size = New System.Drawing.Size(84, 600)
        Me.tsbStartPoint.AutoSize = False
        Me.tsbStartPoint.Name = "tsbStartPoint"
        Me.tsbStartPoint.Size = New System.Drawing.Size(76, 22)
        Me.tsbStartPoint.Text = "Start"
        Me.tsbStartPoint.ToolTipText = "Start Event: the point where the map begins"
        Me.tsbFile.AutoSize = False
        Me.tsbFile.Name = "tsbFile"
        Me.tsbFile.Size = New System.Drawing.Size(76, 22)
        Me.tsbFile.Text = "File"
        Me.tsbFile.ToolTipText = "File: a file, or the place a file is copied or moved to"
        Me.tsbFolder.AutoSize = False
        Me.tsbFolder.Name = "tsbFolder"
        Me.tsbFolder.Size = New System.Drawing.Size(76, 22)
        Me.tsbFolder.Text = "Folder"
        Me.tsbFolder.ToolTipText = "Folder: a folder, or the place files are copied or moved to"
        Me.tsbZip.AutoSize = False
        Me.tsbZip.Name = "tsbZip"
        Me.tsbZip.Size = New System.Drawing.Size(76, 22)
        Me.tsbZip.Text = "Zip"
        Me.tsbZip.ToolTipText = "Zip: zips the incoming file or folder"
        Me.tsbExtraction.AutoSize = False
        Me.tsbExtraction.Name = "tsbExtraction"
        Me.tsbExtraction.Size = New System.Drawing.Size(76, 22)
        Me.tsbExtraction.Text = "Unzip"
        Me.tsbExtraction.ToolTipText = "Extraction: unpacks the incoming .zip into a folder"
        Me.tsbFTP.AutoSize = False
        Me.tsbFTP.Name = "tsbFTP"
        Me.tsbFTP.Size = New System.Drawing.Size(76, 22)
        Me.tsbFTP.Text = "FTP"
        Me.tsbFTP.ToolTipText = "FTP: uploads the incoming file or folder to an FTP server"
        Me.tsbTrash.AutoSize = False
        Me.tsbTrash.Name = "tsbTrash"
        Me.tsbTrash.Size = New System.Drawing.Size(76, 22)
        Me.tsbTrash.Text = "Delete"
        Me.tsbTrash.ToolTipText = "Delete: deletes the incoming file or folder"
        Me.tsbEmail.AutoSize = False
        Me.tsbEmail.Name = "tsbEmail"
        Me.tsbEmail.Size = New System.Drawing.Size(76, 22)
        Me.tsbEmail.Text = "Email"
        Me.tsbEmail.ToolTipText = "Email: sends a mail with the incoming file attached"
        Me.tsbDownload.AutoSize = False
        Me.tsbDownload.Name = "tsbDownload"
        Me.tsbDownload.Size = New System.Drawing.Size(76, 22)
        Me.tsbDownload.Text = "Download"
        Me.tsbDownload.ToolTipText = "Web Download: downloads a URL to a file"
        Me.tsbCommandPrompt.AutoSize = False
        Me.tsbCommandPrompt.Name = "tsbCommandPrompt"
        Me.tsbCommandPrompt.Size = New System.Drawing.Size(76, 22)
        Me.tsbCommandPrompt.Text = "Command"
        Me.tsbCommandPrompt.ToolTipText = "Command Prompt: runs a command line"
        Me.tsbLaunch.AutoSize = False
        Me.tsbLaunch.Name = "tsbLaunch"
        Me.tsbLaunch.Size = New System.Drawing.Size(76, 22)
        Me.tsbLaunch.Text = "Launch"
        Me.tsbLaunch.ToolTipText = "Launch Application: starts a program"
        Me.tsbParser.AutoSize = False
        Me.tsbParser.Name = "tsbParser"
        Me.tsbParser.Size = New System.Drawing.Size(76, 22)
        Me.tsbParser.Text = "Replace"
        Me.tsbParser.ToolTipText = "Search & Replace: rewrites a text file by regular expression"
        Me.tsbFileSystem.AutoSize = False
        Me.tsbFileSystem.Name = "tsbFileSystem"
        Me.tsbFileSystem.Size = New System.Drawing.Size(76, 22)
        Me.tsbFileSystem.Text = "Watch"
        Me.tsbFileSystem.ToolTipText = "File System Event: waits for a change in a folder"
        Me.tsbTimer.AutoSize = False
        Me.tsbTimer.Name = "tsbTimer"
        Me.tsbTimer.Size = New System.Drawing.Size(76, 22)
        Me.tsbTimer.Text = "Timer"
        Me.tsbTimer.ToolTipText = "Timer Event: waits for a time"
        Me.tsbQuestion.AutoSize = False
        Me.tsbQuestion.Name = "tsbQuestion"
        Me.tsbQuestion.Size = New System.Drawing.Size(76, 22)
        Me.tsbQuestion.Text = "Question"
        Me.tsbQuestion.ToolTipText = "Question: asks the user Yes or No"
        Me.tsbAlert.AutoSize = False
        Me.tsbAlert.Name = "tsbAlert"
        Me.tsbAlert.Size = New System.Drawing.Size(76, 22)
        Me.tsbAlert.Text = "Alert"
        Me.tsbAlert.ToolTipText = "Alert: shows a message to the user"
        Me.tsbInput.AutoSize = False
        Me.tsbInput.Name = "tsbInput"
        Me.tsbInput.Size = New System.Drawing.Size(76, 22)
        Me.tsbInput.Text = "Input"
        Me.tsbInput.ToolTipText = "User Input: asks the user for a value"
        Me.tsbVariable.AutoSize = False
        Me.tsbVariable.Name = "tsbVariable"
        Me.tsbVariable.Size = New System.Drawing.Size(76, 22)
        Me.tsbVariable.Text = "Variable"
        Me.tsbVariable.ToolTipText = "Variable: stores the value of a Store link"
        Me.tsbDriveAdded.AutoSize = False
        Me.tsbDriveAdded.Name = "tsbDriveAdded"
        Me.tsbDriveAdded.Size = New System.Drawing.Size(76, 22)
        Me.tsbDriveAdded.Text = "Drive"
        Me.tsbDriveAdded.ToolTipText = "Drive Added"
        Me.tsbDriveAdded.Visible = False
        '
        'flow
        '
        Me.flow.AllowDrop = True
        Me.flow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flow.Name = "flow"
        '
        'khgMap, khpProperties, khgLog
        '
        Me.khgMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgMap.Name = "khgMap"
        Me.khgMap.Text = "Map"
        Me.khgMap.Panel.Controls.Add(Me.flow)
        Me.pg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pg.Name = "pg"
        Me.btnPropHelp.Text = "?"
        Me.khpProperties.ButtonSpecs.Add(Me.btnPropHelp)
        Me.khpProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khpProperties.Name = "khpProperties"
        Me.khpProperties.Text = "Properties"
        Me.khpProperties.Panel.Controls.Add(Me.pg)
        Me.ColumnHeader1.Text = "Task"
        Me.ColumnHeader1.Width = 100
        Me.ColumnHeader2.Text = "Message"
        Me.ColumnHeader2.Width = 200
        Me.ColumnHeader3.Text = "Time"
        Me.ColumnHeader3.Width = 120
        Me.ColumnHeader4.Text = "Detail"
        Me.ColumnHeader4.Width = 200
        Me.lvTaskInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvTaskInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTaskInfo.FullRowSelect = True
        Me.lvTaskInfo.Name = "lvTaskInfo"
        Me.lvTaskInfo.SmallImageList = Me.il16
        Me.lvTaskInfo.View = System.Windows.Forms.View.Details
        Me.khgLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.khgLog.Name = "khgLog"
        Me.khgLog.Text = "Task Log"
        Me.khgLog.Panel.Controls.Add(Me.lvTaskInfo)
        '
        'KryptonSplitContainer: the map on the left, properties over the task log on the right
        '
        Me.kscRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kscRight.Name = "kscRight"
        Me.kscRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.kscRight.Panel1.Controls.Add(Me.khpProperties)
        Me.kscRight.Panel2.Controls.Add(Me.khgLog)
        Me.kscRight.Size = New System.Drawing.Size(320, 600)
        Me.kscRight.SplitterDistance = 300
        Me.KryptonSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonSplitContainer.Name = "KryptonSplitContainer"
        Me.KryptonSplitContainer.Panel1.Controls.Add(Me.khgMap)
        Me.KryptonSplitContainer.Panel2.Controls.Add(Me.kscRight)
        Me.KryptonSplitContainer.Size = New System.Drawing.Size(920, 600)
        Me.KryptonSplitContainer.SplitterDistance = 560
        '
        'sbr
        '
        Me.sbr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stlblStatus, Me.tslblProgress, Me.pbTask})
        Me.sbr.Name = "sbr"
        Me.stlblStatus.Name = "stlblStatus"
        Me.stlblStatus.Spring = True
        Me.stlblStatus.Text = "Ready..."
        Me.stlblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tslblProgress.Name = "tslblProgress"
        Me.pbTask.Name = "pbTask"
        '
        'cmsLink, cmsNode
        '
        Me.cmsLink.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisabledToolStripMenuItem, Me.ToolStripSeparator12, Me.CompletionToolStripMenuItem, Me.SuccessToolStripMenuItem, Me.FailureToolStripMenuItem, Me.ToolStripSeparator13, Me.CopyToolStripMenuItem, Me.MoveToolStripMenuItem})
        Me.cmsLink.Name = "cmsLink"
        Me.DisabledToolStripMenuItem.Name = "DisabledToolStripMenuItem"
        Me.DisabledToolStripMenuItem.Text = "Disabled"
        Me.CompletionToolStripMenuItem.Name = "CompletionToolStripMenuItem"
        Me.CompletionToolStripMenuItem.Text = "Completion"
        Me.SuccessToolStripMenuItem.Name = "SuccessToolStripMenuItem"
        Me.SuccessToolStripMenuItem.Text = "Success"
        Me.FailureToolStripMenuItem.Name = "FailureToolStripMenuItem"
        Me.FailureToolStripMenuItem.Text = "Failure"
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Text = "Copy"
        Me.MoveToolStripMenuItem.Name = "MoveToolStripMenuItem"
        Me.MoveToolStripMenuItem.Text = "Move"
        Me.ActionsToolStripMenuItem.Name = "ActionsToolStripMenuItem"
        Me.ActionsToolStripMenuItem.Text = "Actions"
        Me.CloneToolStripMenuItem.Name = "CloneToolStripMenuItem"
        Me.CloneToolStripMenuItem.Text = "Clone"
        Me.cmsNode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActionsToolStripMenuItem, Me.ToolStripSeparator14, Me.CloneToolStripMenuItem})
        Me.cmsNode.Name = "cmsNode"
        '
        'tmrFlasher
        '
        Me.tmrFlasher.Interval = 250
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.KryptonSplitContainer)
        Me.Controls.Add(Me.tsTools)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.sbr)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FileSavvy [New Map]"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
