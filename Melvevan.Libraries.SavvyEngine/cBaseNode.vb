Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Base of every step of a map. A step runs through Execute, reports through the feedback and
''' progress delegates, and ends with a status that decides which out links cMapProcessor follows.
''' Public read/write properties are the step's settings, saved with the map and shown in the
''' property grid; run-time state is kept out of both.
''' </summary>
<Serializable()> _
Public MustInherit Class cBaseNode

#Region "Types"
    Public Delegate Sub TaskFeedbackDelegate(ByVal sTask As String, ByVal sMessage As String, ByVal sTime As String, ByVal sDetail As String, ByVal eStatus As eNodeStatus)
    Public Delegate Sub TaskProgressDelegate(ByVal sMessage As String, ByVal iPercent As Integer)

    ''' <summary>
    ''' The engine's names and the UI's names (STATUS_*) for the same values.
    ''' </summary>
    Public Enum eNodeStatus
        ensNone = 0
        ensProcessing = 1
        ensSuccess = 2
        ensFailure = 3
        ABORTED = 4
        STATUS_IDLE = ensNone
        STATUS_RUNNING = ensProcessing
        STATUS_ERROR = ensFailure
    End Enum

    Public Enum eImageKeys
        File = 0
        Folder_Closed = 1
        FTP = 2
        Zip = 3
        Extraction = 4
        Delete = 5
        Email = 6
        Web_Download = 7
        Command_Prompt = 8
        File_Parser = 9
        File_System_Event = 10
        Alert = 11
        Variable = 12
    End Enum
#End Region

#Region "Member Vars"
    Protected m_bAcceptsFSO As Boolean
    Protected m_bCreatesFSO As Boolean
    Protected m_lstActions As New List(Of cNodeAction)
    Private m_sDisplayText As String
    Private m_iImageIndex As Integer
    Private m_eStatus As eNodeStatus = eNodeStatus.ensNone
    Private m_bAborted As Boolean
    <NonSerialized()> Private m_oFeedback As TaskFeedbackDelegate
    <NonSerialized()> Private m_oProgress As TaskProgressDelegate
#End Region

#Region "Constructors"
    Public Sub New(ByVal sDisplayText As String, ByVal iImageIndex As Integer)
        m_sDisplayText = sDisplayText
        m_iImageIndex = iImageIndex
        InitializeActions()
    End Sub
#End Region

#Region "Properties"
    <DisplayName("Display Text")>
    <Description("The text shown on the step in the map and in the task log.")>
    Public Property DisplayText() As String
        Get
            Return m_sDisplayText
        End Get
        Set(ByVal Value As String)
            m_sDisplayText = Value
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property ImageIndex() As Integer
        Get
            Return m_iImageIndex
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property NodeStatus() As eNodeStatus
        Get
            Return m_eStatus
        End Get
    End Property

    ''' <summary>
    ''' Set by cMapProcessor when the user stops a run; long steps check it between their parts.
    ''' </summary>
    <Browsable(False), XmlIgnore()>
    Public Property Aborted() As Boolean
        Get
            Return m_bAborted
        End Get
        Set(ByVal Value As Boolean)
            m_bAborted = Value
        End Set
    End Property

    <Browsable(False)>
    Public WriteOnly Property FeedbackDelegate() As TaskFeedbackDelegate
        Set(ByVal Value As TaskFeedbackDelegate)
            m_oFeedback = Value
        End Set
    End Property

    <Browsable(False)>
    Public WriteOnly Property ProgressDelegate() As TaskProgressDelegate
        Set(ByVal Value As TaskProgressDelegate)
            m_oProgress = Value
        End Set
    End Property

    <Browsable(False), XmlIgnore()>
    Public ReadOnly Property Actions() As List(Of cNodeAction)
        Get
            Return m_lstActions
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Gives a new step its label, numbered by the count of items on the map.
    ''' </summary>
    Public Overridable Sub InitializeNode(ByVal sDefaultValue As String, ByVal iNodeCount As Integer)
        DisplayText = m_sDisplayText & " " & iNodeCount
    End Sub

    Public Sub InitializeActions()
        m_lstActions.Clear()
        DefineActions()
    End Sub

    ''' <summary>
    ''' Runs the step on its input and returns its output. An exception ends the step in failure.
    ''' </summary>
    Public Function Execute(ByVal oInput As Object, ByVal oSrcLink As cBaseLink) As Object
        Dim oOutput As Object = Nothing
        m_eStatus = eNodeStatus.ensNone
        Try
            InternalExecute(oInput, oOutput)
        Catch ex As Exception
            SetTaskError(ex.Message)
        End Try
        Return oOutput
    End Function

    Public Sub Reset()
        m_eStatus = eNodeStatus.ensNone
        m_bAborted = False
    End Sub

    ''' <summary>
    ''' An independent copy of the step's settings, with its own actions.
    ''' </summary>
    Public Function Clone() As cBaseNode
        Dim oClone As cBaseNode = CType(MemberwiseClone(), cBaseNode)
        oClone.m_lstActions = New List(Of cNodeAction)
        oClone.InitializeActions()
        oClone.Reset()
        Return oClone
    End Function

    ''' <summary>
    ''' Whether this step takes a link of the given type from a step of the given type: Copy and
    ''' Move need a step that creates file operations feeding one that accepts them, Store needs a
    ''' variable, and Complete, Success and Failure are always taken.
    ''' </summary>
    Public Function Accepts(ByVal oOriginType As Type, ByVal eLinkType As cBaseLink.eLinkType) As Boolean
        Select Case eLinkType
            Case cBaseLink.eLinkType.COPY, cBaseLink.eLinkType.MOVE
                Return m_bAcceptsFSO AndAlso oOriginType IsNot Nothing AndAlso CType(Activator.CreateInstance(oOriginType), cBaseNode).m_bCreatesFSO
            Case cBaseLink.eLinkType.STORE
                Return TypeOf Me Is cVariable
            Case Else
                Return True
        End Select
    End Function
#End Region

#Region "Template Methods"
    Protected MustOverride Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)

    Protected Overridable Sub DefineActions()
    End Sub

    Protected Sub SetDisplayText(ByVal sText As String)
        m_sDisplayText = sText
    End Sub

    Protected Sub SetTaskStatus(ByVal eStatus As eNodeStatus, ByVal sMessage As String, Optional ByVal sDetail As String = "")
        m_eStatus = eStatus
        If m_oFeedback IsNot Nothing Then m_oFeedback(m_sDisplayText, sMessage, Now.ToString, sDetail, eStatus)
    End Sub

    Protected Sub SetTaskSuccess(ByVal sMessage As String, Optional ByVal sDetail As String = "")
        SetTaskStatus(eNodeStatus.ensSuccess, sMessage, sDetail)
    End Sub

    Protected Sub SetTaskError(ByVal sMessage As String, Optional ByVal sDetail As String = "")
        SetTaskStatus(eNodeStatus.ensFailure, sMessage, sDetail)
    End Sub

    Protected Sub SetTaskProgress(ByVal sMessage As String, ByVal iPercent As Integer)
        If m_oProgress IsNot Nothing Then m_oProgress(sMessage, iPercent)
    End Sub

    Protected Sub SetTaskProgress(ByVal dPercent As Double)
        SetTaskProgress("", CInt(dPercent))
    End Sub

    ''' <summary>
    ''' True when the input came through a Move link, so the step removes its source once done.
    ''' </summary>
    Protected Shared Function CameThroughMove(ByVal oInput As Object) As Boolean
        Return TypeOf oInput Is cFSOperation AndAlso CType(oInput, cFSOperation).Move
    End Function
#End Region

End Class
