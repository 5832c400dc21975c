Namespace ApplicationFeedback

    ''' <summary>
    ''' Levels of a feedback message, in the order of GenericFeedback.eMessageLevel.
    ''' </summary>
    Public Enum MessageLevel As Integer
        eml_Info = 0
        eml_Warning
        eml_Error
        eml_Fatal
        eml_Status
        eml_Tip
    End Enum

    Public Enum ProgressType
        eml_StartProgress
        eml_Progress
        eml_CompleteProgress
    End Enum

    ''' <summary>
    ''' Main is the overall task; SubTask is a step within it.
    ''' </summary>
    Public Enum ProgressLevel
        epl_Main
        epl_SubTask
    End Enum

End Namespace
