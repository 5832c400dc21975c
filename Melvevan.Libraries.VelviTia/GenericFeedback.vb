''' <summary>
''' Broadcasts application-wide messages, progress reports and named events through three shared
''' events, so code that reports and code that listens never need references to each other. Each
''' level helper, such as ErrorFeedback, calls Feedback with its level, which wraps the arguments in
''' a FeedbackEventArgs and raises ApplicationFeedback. Progress works the same way through
''' ApplicationProgress, except that handlers can set Abort on the args and Progress copies it back
''' to the caller's ByRef flag. Because the events are Shared, a subscriber stays referenced until
''' it removes its handler.
''' </summary>
Public Class GenericFeedback
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Every field is set only by the constructor and exposed read-only, so no handler can change
    ''' what later handlers see.
    ''' </summary>
    Public Class FeedbackEventArgs
        Inherits EventArgs

        Private m_sMessage As String
        Private m_oUserData As Object
        Private m_sGroup As String
        Private m_eLevel As eMessageLevel

        Public Sub New(ByVal eLevel As eMessageLevel, ByVal sMessage As String, ByVal oUserData As Object, ByVal sGroup As String)
            m_sMessage = sMessage
            m_oUserData = oUserData
            m_sGroup = sGroup
            m_eLevel = eLevel
        End Sub

        Public ReadOnly Property MessageLevel() As eMessageLevel
            Get
                Return m_eLevel
            End Get
        End Property

        Public ReadOnly Property Message() As String
            Get
                Return m_sMessage
            End Get
        End Property

        Public ReadOnly Property Group() As String
            Get
                Return m_sGroup
            End Get
        End Property

        Public ReadOnly Property UserData() As Object
            Get
                Return m_oUserData
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Info through Fatal rise with severity from 0 to 3, but Status is 4 and Tip is 5, so a filter
    ''' such as level &gt;= eml_Warning also passes Status and Tip messages.
    ''' </summary>
    Public Enum eMessageLevel As Integer
        eml_Info = 0
        eml_Warning
        eml_Error
        eml_Fatal
        eml_Status
        eml_Tip
    End Enum

    ''' <summary>
    ''' Only Abort is writable, and one instance goes to every handler in turn, so a later handler
    ''' can overwrite an Abort set by an earlier one.
    ''' </summary>
    Public Class ProgressEventArgs
        Inherits EventArgs

        Private m_sMessage As String
        Private m_bAbort As Boolean
        Private m_sGroup As String
        Private m_lValue As Long
        Private m_eProgressType As eProgressType

        Public Sub New(ByVal eType As eProgressType, ByVal sMessage As String, ByVal lValue As Long, ByVal sGroup As String)
            m_sMessage = sMessage
            ' Abort always starts False whatever the caller's flag was, so afterwards it reflects
            ' only what handlers set.
            m_bAbort = False
            m_sGroup = sGroup
            m_lValue = lValue
            m_eProgressType = eType
        End Sub

        Public ReadOnly Property ProgressType() As eProgressType
            Get
                Return m_eProgressType
            End Get
        End Property

        Public ReadOnly Property [Message]() As String
            Get
                Return m_sMessage
            End Get
        End Property

        Public ReadOnly Property Value() As Long
            Get
                Return m_lValue
            End Get
        End Property

        Public ReadOnly Property Group() As String
            Get
                Return m_sGroup
            End Get
        End Property

        Public Property Abort() As Boolean
            Get
                Return m_bAbort
            End Get
            Set(ByVal value As Boolean)
                m_bAbort = value
            End Set
        End Property
    End Class

    Public Enum eProgressType
        ept_Start
        eml_Progress
        eml_Complete
    End Enum

    Public Delegate Sub ApplicationFeedbackEventHandler(ByVal e As FeedbackEventArgs)

    Public Shared Event ApplicationFeedback As ApplicationFeedbackEventHandler

    ''' <summary>
    ''' oUserData and sGroup pass through untouched, defaulting to Nothing and an empty string, for
    ''' handlers to interpret.
    ''' </summary>
    Public Shared Sub Feedback(ByVal eLevel As eMessageLevel, ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(New FeedbackEventArgs(eLevel, sMessage, oUserData, sGroup))
    End Sub

    Public Shared Sub Feedback(ByVal e As FeedbackEventArgs)
        ' RaiseEvent does nothing when no handler is attached, so feedback sent before anyone
        ' subscribes is lost.
        RaiseEvent ApplicationFeedback(e)
    End Sub

    Public Shared Sub FatalFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Fatal, sMessage, oUserData, sGroup)
    End Sub

    Public Shared Sub ErrorFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Error, sMessage, oUserData, sGroup)
    End Sub

    Public Shared Sub WarningFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Warning, sMessage, oUserData, sGroup)
    End Sub

    Public Shared Sub InfoFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Info, sMessage, oUserData, sGroup)
    End Sub

    Public Shared Sub TipFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Tip, sMessage, oUserData, sGroup)
    End Sub

    Public Shared Sub StatusFeedback(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Status, sMessage, oUserData, sGroup)
    End Sub

    ''' <summary>
    ''' Identical to StatusFeedback; the attribute makes callers get a build warning.
    ''' </summary>
    <Obsolete("Please use StatusFeedback or the more generic Feedback instead of this method")> _
    Public Shared Sub Status(ByVal sMessage As String, Optional ByVal oUserData As Object = Nothing, Optional ByVal sGroup As String = "")
        Feedback(eMessageLevel.eml_Status, sMessage, oUserData, sGroup)
    End Sub

    Public Delegate Sub ApplicationProgressEventHandler(ByVal e As ProgressEventArgs)

    Public Shared Event ApplicationProgress As ApplicationProgressEventHandler

    ''' <summary>
    ''' lValue defaults to 100 here but to 0 in the update and complete helpers; the literal False
    ''' passed as bAbort means an Abort set on the start event never reaches the caller.
    ''' </summary>
    Public Shared Sub StartProgress(Optional ByVal sMessage As String = "", Optional ByVal lValue As Long = 100, Optional ByVal sGroup As String = "")
        Progress(eProgressType.ept_Start, sMessage, lValue, sGroup, False)
    End Sub

    ''' <summary>
    ''' bAbort is passed on ByRef, so a handler setting e.Abort = True leaves the caller's flag
    ''' True; its incoming value is ignored.
    ''' </summary>
    Public Shared Sub UpdateProgress(Optional ByVal sMessage As String = "", Optional ByVal lValue As Long = 0, Optional ByVal sGroup As String = "", Optional ByRef bAbort As Boolean = False)
        Progress(eProgressType.eml_Progress, sMessage, lValue, sGroup, bAbort)
    End Sub

    Public Shared Sub UpdateProgress(ByVal lValue As Long, Optional ByRef bAbort As Boolean = False)
        Progress(eProgressType.eml_Progress, "", lValue, "", bAbort)
    End Sub

    ''' <summary>
    ''' Like StartProgress, this drops any Abort a handler sets.
    ''' </summary>
    Public Shared Sub CompleteProgress(Optional ByVal sMessage As String = "", Optional ByVal lValue As Long = 0, Optional ByVal sGroup As String = "")
        Progress(eProgressType.eml_Complete, sMessage, lValue, sGroup, False)
    End Sub

    ''' <summary>
    ''' Handlers all run synchronously before e.Abort is written back, so with no handlers attached
    ''' bAbort ends up False.
    ''' </summary>
    Public Shared Sub Progress(ByVal eType As eProgressType, ByVal sMessage As String, ByVal lValue As Long, ByVal sGroup As String, Optional ByRef bAbort As Boolean = False)
        Dim e As New ProgressEventArgs(eType, sMessage, lValue, sGroup)
        RaiseEvent ApplicationProgress(e)
        bAbort = e.Abort
    End Sub

    ''' <summary>
    ''' The caller keeps the args object and can read e.Abort itself after the handlers return.
    ''' </summary>
    Public Shared Sub Progress(ByVal e As ProgressEventArgs)
        RaiseEvent ApplicationProgress(e)
    End Sub

    Public Shared Event ApplicationEvent(ByVal sender As Object, ByVal sEventName As String, ByVal e As System.EventArgs)

    Public Shared Sub RaiseAppEvent(ByVal sender As Object, ByVal sEventName As String)
        ' Supplies EventArgs.Empty so handlers never get Nothing for e from this overload.
        RaiseAppEvent(sender, sEventName, EventArgs.Empty)
    End Sub

    Public Shared Sub RaiseAppEvent(ByVal sender As Object, ByVal sEventName As String, ByVal e As System.EventArgs)
        RaiseEvent ApplicationEvent(sender, sEventName, e)
    End Sub
End Class
