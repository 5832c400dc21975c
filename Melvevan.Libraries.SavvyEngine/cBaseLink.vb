Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' The settings of a link between two steps: which outcome it follows, whether it runs, in what
''' order and how often, and how it looks on the canvas.
''' </summary>
<Serializable()> _
Public Class cBaseLink

    ''' <summary>
    ''' The engine's names and the UI's names for the same six values. STORE is the lowest, so that
    ''' at equal Order a value is stored before the step's other links run.
    ''' </summary>
    Public Enum eLinkType
        eltForward = 0
        eltOnSuccess = 1
        eltOnFailure = 2
        eltFSDirectory = 3
        eltFSFile = 4
        eltWaitAll = -1
        ''' <summary>
        ''' Each UI name is an alias with the same number as its engine name, so SUCCESS and
        ''' eltOnSuccess are both 1 and any Select Case matches either spelling.
        ''' </summary>
        PASS = eltForward
        SUCCESS = eltOnSuccess
        FAILURE = eltOnFailure
        COPY = eltFSDirectory
        MOVE = eltFSFile
        STORE = eltWaitAll
    End Enum

    ''' <summary>
    ''' The number of times this link has been followed; only IncrementCount raises it and only
    ''' Reset sets it back to zero.
    ''' </summary>
    Private m_iProcessingCount As Integer

#Region "Properties"
    <DisplayName("Link Type")>
    Public Property LinkType As eLinkType = eLinkType.PASS

    Public Property Disabled As Boolean

    <Description("Links leaving a step run from the lowest Order up.")>
    Public Property Order As Integer = 1

    <DisplayName("Max Processing Count")>
    <Description("How many times the link may be followed in one run; -1 is unlimited.")>
    Public Property MaxProcessingCount As Integer = -1

    <DisplayName("Waits For Node In Links")>
    <Description("Followed only once every link into its step has been followed.")>
    Public Property WaitsForNodeInLinks As Boolean

    ''' <summary>
    ''' Hidden from the property grid because it is run-time state, not a setting of the link.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property ProcessingCount As Integer
        Get
            Return m_iProcessingCount
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property DisplayText As String
        Get
            ' Because the aliases share values, the cases match either name; Case Else covers
            ' STORE (-1) and also any integer outside the six, such as 7, which would likewise
            ' show "Store".
            Select Case LinkType
                Case eLinkType.PASS : Return "Complete"
                Case eLinkType.SUCCESS : Return "Success"
                Case eLinkType.FAILURE : Return "Failure"
                Case eLinkType.COPY : Return "Copy"
                Case eLinkType.MOVE : Return "Move"
                Case Else : Return "Store"
            End Select
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property ToolTipText As String
        Get
            Select Case LinkType
                Case eLinkType.PASS : Return "Followed whatever the outcome of the step"
                Case eLinkType.SUCCESS : Return "Followed when the step succeeds"
                Case eLinkType.FAILURE : Return "Followed when the step fails"
                Case eLinkType.COPY : Return "Copies the step's file or folder to the next step"
                Case eLinkType.MOVE : Return "Moves the step's file or folder to the next step"
                Case Else : Return "Stores the step's output in a variable"
            End Select
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Color As Color
        Get
            ' Unlike DisplayText, STORE has its own case here, so Case Else draws only PASS, and
            ' any value outside the six, in black.
            Select Case LinkType
                Case eLinkType.SUCCESS : Return Color.Green
                Case eLinkType.FAILURE : Return Color.Red
                Case eLinkType.COPY : Return Color.Blue
                Case eLinkType.MOVE : Return Color.DarkOrange
                Case eLinkType.STORE : Return Color.Purple
                Case Else : Return Color.Black
            End Select
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property LinkStyle As DashStyle
        Get
            ' A disabled link keeps its type colour and is only drawn dashed, so it stays on the
            ' canvas but looks different.
            Return If(Disabled, DashStyle.Dash, DashStyle.Solid)
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Adds one without reading MaxProcessingCount, so the count can pass that limit; it only grows
    ''' until Reset.
    ''' </summary>
    Public Sub IncrementCount()
        m_iProcessingCount += 1
    End Sub

    ''' <summary>
    ''' Clears only the run count; the link's settings such as Order and LinkType are untouched.
    ''' </summary>
    Public Sub Reset()
        m_iProcessingCount = 0
    End Sub
#End Region

End Class
