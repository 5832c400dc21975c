' Carries user-facing messages and progress reports from library code to whatever handlers a host
' registers, and logs and shows unhandled errors. Code reports through a cApplicationEvents
' instance, which cEventEnabler subclasses keep for this purpose. Each Feedback or Progress call
' wraps its arguments in an event-args object and raises the matching event synchronously to every
' attached handler. Progress handlers can set Abort on the shared args, and that value is copied
' back to the caller's ByRef flag. GenericDebug holds shared state for one debug log per product:
' InitializeErrorHandling fills that state, writes a session header once and hooks the crash
' events, after which HandleError appends an exception report and may show an error dialog.
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Diagnostics

Namespace ApplicationFeedback
''' <summary>
''' Read-only payload for FeedbackEvent; every value is fixed in the constructor, so one instance
''' can be passed to several handlers without any of them changing what the others see.
''' </summary>
Public Class FeedbackEventArgs : Inherits EventArgs
    Private m_sMessage As String
    Private m_oUserData As Object
    Private m_sGroup As String
    Private m_eLevel As MessageLevel
    Sub New(ByVal eLevel As MessageLevel, ByVal sMessage As String, ByVal oUserData As Object, ByVal sGroup As String)
        m_sMessage = sMessage
        m_oUserData = oUserData
        m_sGroup = sGroup
        m_eLevel = eLevel
    End Sub
    Public ReadOnly Property MessageLevel() As MessageLevel
        Get
            MessageLevel = m_eLevel
        End Get
    End Property
    Public ReadOnly Property Message() As String
        Get
            Message = m_sMessage
        End Get
    End Property
    Public ReadOnly Property Group() As String
        Get
            Group = m_sGroup
        End Get
    End Property
    Public ReadOnly Property UserData() As Object
        Get
            UserData = m_oUserData
        End Get
    End Property
End Class
''' <summary>
''' Payload for ProgressEvent. Abort is the only settable member, and it is how a handler sends a
''' reply back to the code that raised the event.
''' </summary>
Public Class ProgressEventArgs : Inherits EventArgs
    Private m_sMessage As String
    ''' <summary>
    ''' Starts False on every new instance; only a handler's Abort setter changes it, and Progress
    ''' reads it back once all handlers have run.
    ''' </summary>
    Private m_bAbort As Boolean
    Private m_oUserData As Object
    Private m_dValue As Double
    Private m_bSuccess As Boolean = True
    Private m_eProgressType As ProgressType
    Private m_eProgressLevel As ProgressLevel
    Sub New(ByVal eType As ProgressType, ByVal sMessage As String, ByVal dValue As Double, ByVal eLevel As ProgressLevel, ByVal oUserData As Object, ByVal bSuccess As Boolean)
        m_sMessage = sMessage
        m_bAbort = False
        m_oUserData = oUserData
        m_dValue = dValue
        m_eProgressType = eType
        m_bSuccess = bSuccess
        m_eProgressLevel = eLevel
    End Sub
    Public ReadOnly Property ProgressType() As ProgressType
        Get
            ProgressType = m_eProgressType
        End Get
    End Property
    Public ReadOnly Property ProgressLevel() As ProgressLevel
        Get
            ProgressLevel = m_eProgressLevel
        End Get
    End Property
    Public ReadOnly Property Message() As String
        Get
            Message = m_sMessage
        End Get
    End Property
    Public ReadOnly Property Value() As Double
        Get
            Value = m_dValue
        End Get
    End Property
    Public ReadOnly Property Success() As Boolean
        Get
            Success = m_bSuccess
        End Get
    End Property
    Public ReadOnly Property UserData() As Object
        Get
            UserData = m_oUserData
        End Get
    End Property
    ''' <summary>
    ''' Any handler may set this. Handlers share one instance, so the value left by the last handler
    ''' to write it is what the caller gets.
    ''' </summary>
    Public Property Abort() As Boolean
        Get
            Abort = m_bAbort
        End Get
        Set(ByVal Value As Boolean)
            m_bAbort = Value
        End Set
    End Property


End Class
''' <summary>
''' Base for classes that report through a cApplicationEvents supplied by their creator; subclasses
''' raise feedback and progress through m_oEventHandler rather than declaring events themselves.
''' </summary>
Public MustInherit Class cEventEnabler
    Protected m_oEventHandler As cApplicationEvents
    Sub New(ByVal oEventHandler As cApplicationEvents)
        m_oEventHandler = oEventHandler
    End Sub
End Class

''' <summary>
''' Central event hub. Each constructor overload attaches only the handlers it is given, so an
''' instance built with a progress handler alone drops every Feedback call, because raising an event
''' that has no handlers does nothing.
''' </summary>
Public NotInheritable Class cApplicationEvents
    Sub New(ByVal fFeedbackHandler As FeedbackEventEventHandler, ByVal fProgressHandler As ProgressEventEventHandler)
        MyBase.New()
        AddHandler FeedbackEvent, fFeedbackHandler
        AddHandler ProgressEvent, fProgressHandler

    End Sub
    Sub New(ByVal fProgressHandler As ProgressEventEventHandler)
        MyBase.New()
        AddHandler ProgressEvent, fProgressHandler

    End Sub
    Sub New(ByVal fFeedbackHandler As FeedbackEventEventHandler)
        MyBase.New()
        AddHandler FeedbackEvent, fFeedbackHandler

    End Sub
    'Used when you need to add a new custom handler at run-time
    Public Sub AddCustomHandler(ByVal fFeedbackHandler As FeedbackEventEventHandler, ByVal fProgressHandler As ProgressEventEventHandler)
        '-> explicitly add new event handlers
        AddHandler FeedbackEvent, fFeedbackHandler
        ' AddHandler does not check for duplicates, so passing a handler that is already attached
        ' makes it run twice per event.
        AddHandler ProgressEvent, fProgressHandler

    End Sub
    Public Sub AddCustomHandler(ByVal fProgressHandler As ProgressEventEventHandler)
        '-> explicitly add new event handlers

        AddHandler ProgressEvent, fProgressHandler

    End Sub
    Public Sub AddCustomHandler(ByVal fFeedbackHandler As FeedbackEventEventHandler)
        '-> explicitly add new event handlers
        AddHandler FeedbackEvent, fFeedbackHandler


    End Sub
    Public Event FeedbackEvent(ByVal e As FeedbackEventArgs)
    ''' <summary>
    ''' Convenience overload: the optional arguments default to no user data and an empty group
    ''' before they are wrapped in a FeedbackEventArgs.
    ''' </summary>
    Public Overloads Sub Feedback(ByVal eLevel As MessageLevel, ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(New FeedbackEventArgs(eLevel, sMessage, oUserData, sGroup))
    End Sub

    ''' <summary>
    ''' Raises synchronously: every handler finishes before this returns, in the order the handlers
    ''' were added.
    ''' </summary>
    Public Overloads Sub Feedback(ByVal e As FeedbackEventArgs)

        RaiseEvent FeedbackEvent(e)

    End Sub

    ''' <summary>
    ''' Fatal, Error, Warning, Info, Tip and Status differ only in the MessageLevel they pass to
    ''' Feedback.
    ''' </summary>
    Public Overloads Sub FatalFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(MessageLevel.eml_Fatal, sMessage, oUserData, sGroup)
    End Sub
    Public Overloads Sub ErrorFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(MessageLevel.eml_Error, sMessage, oUserData, sGroup)
    End Sub
    Public Overloads Sub WarningFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(MessageLevel.eml_Warning, sMessage, oUserData, sGroup)
    End Sub
    Public Overloads Sub InfoFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(MessageLevel.eml_Info, sMessage, oUserData, sGroup)
    End Sub
    Public Overloads Sub TipFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(MessageLevel.eml_Tip, sMessage, oUserData, sGroup)
    End Sub
    Public Overloads Sub StatusFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(MessageLevel.eml_Status, sMessage, oUserData, sGroup)
    End Sub

    'progress
    Public Event ProgressEvent(ByVal e As ProgressEventArgs)
    ''' <summary>
    ''' dValue defaults to 100, which reads as the total for the run that follows. A literal False
    ''' is passed as the abort flag, so an Abort set by a handler here is not returned to the
    ''' caller.
    ''' </summary>
    Public Overloads Sub StartProgress(Optional ByVal sMessage As String = "", Optional ByVal dValue As Double = 100, Optional ByVal eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional ByVal oUserData As Object = Nothing)
        Progress(ProgressType.eml_StartProgress, sMessage, dValue, eLevel, oUserData, True, False)

    End Sub
    ''' <summary>
    ''' bAbort is ByRef all the way down to Progress, so a caller that passes its own variable gets
    ''' the handlers' Abort value in it after the call.
    ''' </summary>
    Public Overloads Sub UpdateProgress(Optional ByVal sMessage As String = "", Optional ByVal dValue As Double = 0, Optional ByVal eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional ByVal oUserData As Object = Nothing, Optional ByRef bAbort As Boolean = False)
        Progress(ProgressType.eml_Progress, sMessage, dValue, eLevel, oUserData, True, bAbort)
    End Sub
    ''' <summary>
    ''' Short form for plain numeric updates with no message or user data; for example,
    ''' UpdateProgress(42, , stop) raises eml_Progress with Value 42 and sets stop from the
    ''' handlers.
    ''' </summary>
    Public Overloads Sub UpdateProgress(ByVal dValue As Double, Optional ByVal eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional ByRef bAbort As Boolean = False)
        Progress(ProgressType.eml_Progress, "", dValue, eLevel, Nothing, True, bAbort)
    End Sub
    ''' <summary>
    ''' bSuccess is the only overload input that reaches ProgressEventArgs.Success; Start and Update
    ''' always send True.
    ''' </summary>
    Public Overloads Sub CompleteProgress(Optional ByVal sMessage As String = "", Optional ByVal dValue As Double = 0, Optional ByVal eLevel As ProgressLevel = ProgressLevel.epl_Main, Optional ByVal oUserData As Object = Nothing, Optional ByVal bSuccess As Boolean = True)
        Progress(ProgressType.eml_CompleteProgress, sMessage, dValue, eLevel, oUserData, bSuccess, False)
    End Sub
    'called by client 
    Public Overloads Sub Progress(ByVal eType As ProgressType, ByVal sMessage As String, ByVal dValue As Double, ByVal eLevel As ProgressLevel, ByVal oUserData As Object, ByVal bSuccess As Boolean, Optional ByRef bAbort As Boolean = False)
        ' A fresh args object per call ensures that Abort starts False and that no earlier handler
        ' reply leaks into this report.
        Dim oProgress As New ProgressEventArgs(eType, sMessage, dValue, eLevel, oUserData, bSuccess)
        Progress(oProgress)
        ' Copied after RaiseEvent returns, so it holds whatever the handlers left on the args;
        ' with no handlers attached it stays False.
        bAbort = oProgress.Abort

    End Sub

    ''' <summary>
    ''' Raising a caller-built args lets that caller inspect Abort itself instead of using the ByRef
    ''' flag.
    ''' </summary>
    Public Overloads Sub Progress(ByVal e As ProgressEventArgs)
        RaiseEvent ProgressEvent(e)
    End Sub
End Class

End Namespace

Namespace ErrorHandling
''' <summary>
''' Process-wide error logger built from Shared members; all instances and threads write to the same
''' file path and state.
''' </summary>
Public Class GenericDebug
    ''' <summary>
    ''' Set only through the write-only Silent property; when True, HandleError still logs but never
    ''' opens the error dialog.
    ''' </summary>
    Private Shared m_bSilent As Boolean
    Private Shared m_sPath As String
    Private Shared m_sProduct As String
    Private Shared m_sAssemblyVersion As String
    Private Shared m_sProductVersion As String
    Private Shared m_sCompany As String
    Private Shared m_sEmail As String
    Private Shared m_EventLog As EventLog
    Private Const DATE_FORMAT As String = "dd-MMM-yyy HH:mm:ss"
    ''' <summary>
    ''' Becomes True only after the session header has been written, so a failed Initialize leaves
    ''' it False and HandleError or DebugMessage will try again.
    ''' </summary>
    Private Shared m_bInited As Boolean
    ''' <summary>
    ''' Reads the entry assembly's name and file version info, builds the log folder and writes the
    ''' header once. Any exception, such as a host with no entry assembly, is shown in a message box
    ''' rather than rethrown.
    ''' </summary>
    Private Shared Sub Initialize()
        Dim sEmail As String
        Try
            Dim vinfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetEntryAssembly.Location)

            m_sProduct = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
            m_sProductVersion = vinfo.ProductVersion
            m_sAssemblyVersion = vinfo.FileVersion
            m_sCompany = vinfo.CompanyName
            ' Version info with no company gives an empty or Nothing value; both equal "" in VB,
            ' so a fixed default name is used for the folder.
            If m_sCompany = "" Then
                m_sCompany = "Melvevan"
            End If
            sEmail = System.Configuration.ConfigurationManager.AppSettings("ErrorSupportEmail")
            ' A missing AppSettings key returns Nothing, which also equals "" here, so the
            ' built-in support address is used.
            m_sEmail = IIf(sEmail = "", "support@melvevan.com", sEmail)
            ' Folder is LocalApplicationData\Company\Product\, with a trailing separator so that
            ' DebugFilename can simply append the file name.
            m_sPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & m_sCompany & "\" & m_sProduct & "\"

            If Not IO.Directory.Exists(m_sPath) Then
                IO.Directory.CreateDirectory(m_sPath)
            End If
            ' Repeated InitializeErrorHandling calls refresh the shared fields but append the
            ' header only once per process.
            If m_bInited = False Then
                Dim sHeader As String = GetFileHeader()
                sHeader += "Errors/Debug Messages" & vbCrLf
                IO.File.AppendAllText(DebugFilename, sHeader)
                m_bInited = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub
    ''' <summary>
    ''' Session header written at the top of each run's section in the debug file, so entries from
    ''' separate runs can be told apart in one growing file.
    ''' </summary>
    Private Shared Function GetFileHeader() As String
        Dim s As New Text.StringBuilder
        s.AppendLine()
        s.AppendLine("*Start Debug*****************************************************************************************")
        s.AppendLine(Format(Now, DATE_FORMAT))
        s.AppendLine()
        s.AppendLine("System Information")
        s.AppendLine("----------------------------------------------------")
        s.AppendLine("Product           : " & m_sProduct)
        s.AppendLine("Product Version   : " & m_sProductVersion)
        s.AppendLine("Assembly Version  : " & m_sAssemblyVersion)
        s.AppendLine("App Architecture  : " & IIf(Environment.Is64BitProcess, "x64", "x86"))
        s.AppendLine("OS Architecture   : " & IIf(Environment.Is64BitOperatingSystem, "x64", "x86"))
        s.AppendLine("OS Name           : " & My.Computer.Info.OSFullName)
        s.AppendLine("Machine Name      : " & Environment.MachineName)
        s.AppendLine("User Name         : " & Environment.UserName)
        s.AppendLine("Domain Name       : " & Environment.UserDomainName)
        s.AppendLine("Current Directory : " & Environment.CurrentDirectory)
        s.AppendLine("System Directory  : " & Environment.SystemDirectory)
        s.AppendLine("Command Line      : " & Environment.CommandLine)
        s.AppendLine("----------------------------------------------------")

        Return s.ToString

    End Function
    ''' <summary>
    ''' Call once at startup before showing forms. blnConsoleApp is accepted but not read here.
    ''' </summary>
    Public Shared Sub InitializeErrorHandling(Optional ByVal blnConsoleApp As Boolean = False)
        Initialize()


        '-> Windows crash handling
        RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionHandler
        ' Removing before adding keeps a repeated call from subscribing the same handler twice,
        ' which would log and show each crash twice.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionHandler

        RemoveHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler

    End Sub

    Private Shared Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ' here when we get an unhandled exception    
        HandleError(e.Exception)
    End Sub
    Private Shared Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim E As Exception = DirectCast(args.ExceptionObject, Exception)

    End Sub
    ''' <summary>
    ''' The shorter overloads fill in an empty extra-information string and allow the dialog.
    ''' </summary>
    Public Shared Sub HandleError(ByRef E As Exception)
        HandleError(E, "", False)
    End Sub
    Public Shared Sub HandleError(ByRef E As Exception, ByVal bSurpressDialog As Boolean)
        HandleError(E, "", bSurpressDialog)
    End Sub
    Public Shared Sub HandleError(ByRef E As Exception, ByVal sExtraInformation As String)
        HandleError(E, sExtraInformation, False)
    End Sub
    ''' <summary>
    ''' Logs first and only then shows the dialog, so the report is on disk even if the dialog is
    ''' never closed normally.
    ''' </summary>
    Public Shared Sub HandleError(ByRef E As Exception, ByVal sExtraInformation As String, ByVal bSurpressDialog As Boolean)

        ' Lets HandleError work even when InitializeErrorHandling was never called.
        If Not m_bInited Then
            Initialize()
        End If
        '-> Debug
        DebugMessage(E, sExtraInformation)

        '-> Show Message
        If Environment.UserInteractive AndAlso m_bSilent = False AndAlso bSurpressDialog = False Then
            ' The dialog receives the same text that was written to the log.
            Dim f As New frmError
            With f
                .Product = m_sProduct
                .SupportEmail = m_sEmail
                .LastException = E
                .ErrorReport = GetExceptionMessageText(E, sExtraInformation)
                .ShowDialog()
                ' Forms shown with ShowDialog are not disposed on close, so this releases it
                ' explicitly.
                .Dispose()

            End With
        End If
    End Sub

    ''' <summary>
    ''' Appends one timestamped, tab-separated line. This overload does not call Initialize, so
    ''' before initialization m_sPath and m_sProduct are empty and the line goes to _Debug.txt in
    ''' the current directory. Failures are ignored.
    ''' </summary>
    Public Shared Sub DebugMessage(ByRef sMsg As String)
        Try
            IO.File.AppendAllText(DebugFilename, Format(Now, DATE_FORMAT) & vbTab & sMsg & vbCrLf)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Appends the full exception report; any I/O error is swallowed so that logging can never
    ''' raise a second exception inside error handling.
    ''' </summary>
    Private Shared Sub DebugMessage(ByRef E As Exception, ByVal sExtraInformation As String)
        Try

            If m_bInited = False Then
                Initialize()
            End If
            Dim s As String = GetExceptionMessageText(E, sExtraInformation)
            IO.File.AppendAllText(DebugFilename, s & vbCrLf)
        Catch ex As Exception
        End Try

    End Sub
    Public Shared ReadOnly Property DebugPath() As String
        Get
            Return m_sPath
        End Get
    End Property
    ''' <summary>
    ''' Combines folder and product, e.g. a product named App gives ...\Company\App\App_Debug.txt.
    ''' </summary>
    Friend Shared ReadOnly Property DebugFilename() As String
        Get
            Return m_sPath & m_sProduct & "_Debug.txt"
        End Get
    End Property
    Public Shared WriteOnly Property Silent() As Boolean
        Set(ByVal Value As Boolean)
            m_bSilent = Value

        End Set
    End Property
    ''' <summary>
    ''' Builds the multi-section report used both for the log and for the dialog. It reads the
    ''' shared product fields, so before Initialize those lines are blank.
    ''' </summary>
    Friend Shared Function GetExceptionMessageText(ByRef E As Exception, ByVal sExtraInformation As String) As String

        Dim s As New Text.StringBuilder
        s.AppendLine()
        s.AppendLine("-EXCEPTION--------------------------------")
        s.AppendLine("    Date             : " & Format(Now, DATE_FORMAT))
        s.AppendLine("    Product          : " & m_sProduct)
        s.AppendLine("    Product Version  : " & m_sProductVersion)
        s.AppendLine("    Assembly Version : " & m_sAssemblyVersion)
        s.AppendLine()
        s.AppendLine("-SYSTEM INFORMATION---------------------------------")
        s.AppendLine("    Product           : " & m_sProduct)
        s.AppendLine("    OS Architecture   : " & IIf(Environment.Is64BitOperatingSystem, "x64", "x86"))
        s.AppendLine("    Product Version   : " & m_sProductVersion)
        s.AppendLine("    Assembly Version  : " & m_sAssemblyVersion)
        s.AppendLine("    App Architecture  : " & IIf(Environment.Is64BitProcess, "x64", "x86"))
        s.AppendLine("    Machine Name      : " & Environment.MachineName)
        s.AppendLine("    User Name         : " & Environment.UserName)
        s.AppendLine("    Domain Name       : " & Environment.UserDomainName)
        s.AppendLine("    OS Name           : " & My.Computer.Info.OSFullName)
        s.AppendLine("    Windows Version   : " & Environment.OSVersion.ToString)
        s.AppendLine("    Current Directory : " & Environment.CurrentDirectory)
        s.AppendLine("    System Directory  : " & Environment.SystemDirectory)
        s.AppendLine("    Command Line      : " & Environment.CommandLine)
        s.AppendLine()
        s.AppendLine("-ERROR DETAILS---------------------------")
        s.AppendLine("    Message   : " & E.Message)
        s.AppendLine("    Source    : " & E.Source)
        ' TargetSite can be Nothing, for example for an exception that was never thrown; in that
        ' case no Assembly line is written and placeholders stand in.
        If E.TargetSite Is Nothing Then
            s.AppendLine("    Module    : <Unknown>")
            s.AppendLine("    Method    : <Unknown>")
        Else
            s.AppendLine("    Assembly  : " & E.TargetSite.DeclaringType.Assembly.FullName)
            s.AppendLine("    Module    : " & E.TargetSite.DeclaringType.Name)
            s.AppendLine("    Method    : " & E.TargetSite.Name)
        End If
        s.AppendLine()
        s.AppendLine("-LOG FILE---------------------------------")
        s.AppendLine("    Log File         : " & DebugFilename)
        ' Nothing also compares equal to "" in VB, so a null extra string omits this whole
        ' section.
        If sExtraInformation <> "" Then
            s.AppendLine()
            s.AppendLine("-EXTRA INFO------------------------------")
            s.AppendLine("    " & sExtraInformation)
        End If
        s.AppendLine()
        s.AppendLine("-STACK TRACE-----------------------------")
        ' The stack trace is indented only on its first line; later lines keep their own
        ' formatting.
        s.AppendLine("    " & E.StackTrace)
        s.AppendLine("------------------------------------------")
        GetExceptionMessageText = s.ToString

    End Function

End Class
End Namespace
