' Stand-in for the host API's failure handling (Autodesk.Revit.DB): failure messages, their severity and
' resolutions, and the FailuresProcessing event's arguments. The stand-in's transactions post no failures, so
' the event (RF Automation's handler) is never raised.
Namespace Autodesk.Revit.DB

    Public Enum FailureSeverity
        None = 0
        Warning = 1
        [Error] = 2
        DocumentCorruption = 3
    End Enum

    Public Enum FailureResolutionType
        Invalid = -1
        [Default] = 0
        CreateElements = 1
        DeleteElements = 2
        DetachElements = 3
        FixElements = 4
        MoveElements = 5
        QuitEditMode = 6
        SaveDocument = 7
        SetValue = 8
        ShowElements = 9
        SkipElements = 10
        UnlockConstraints = 11
        Others = 12
    End Enum

    Public Enum FailureProcessingResult
        [Continue] = 0
        ProceedWithRollBack = 1
        ProceedWithCommit = 2
        WaitForUserInput = 3
    End Enum

    Public Class FailureMessageAccessor
        Friend mText As String
        Friend mSeverity As FailureSeverity
        Friend mResolutions As New List(Of FailureResolutionType)
        Friend mCurrent As FailureResolutionType = FailureResolutionType.Invalid
        Public Function GetDescriptionText() As String
            Return mText
        End Function
        Public Function GetSeverity() As FailureSeverity
            Return mSeverity
        End Function
        Public Function HasResolutionOfType(type As FailureResolutionType) As Boolean
            Return mResolutions.Contains(type)
        End Function
        Public Sub SetCurrentResolutionType(type As FailureResolutionType)
            mCurrent = type
        End Sub
    End Class

    Public Class FailureHandlingOptions
        Friend mClearAfterRollback As Boolean
        Public Function SetClearAfterRollback(clearAfterRollback As Boolean) As FailureHandlingOptions
            mClearAfterRollback = clearAfterRollback
            Return Me
        End Function
    End Class

    Public Class FailuresAccessor
        Friend ReadOnly mMessages As New List(Of FailureMessageAccessor)
        Friend mOptions As New FailureHandlingOptions
        Public Function GetFailureMessages() As IList(Of FailureMessageAccessor)
            Return mMessages.ToList()
        End Function
        ''' <summary>
        ''' Removes any message, errors too; Revit's DeleteWarning accepts only warnings and throws
        ''' for an error.
        ''' </summary>
        Public Sub DeleteWarning(failure As FailureMessageAccessor)
            mMessages.Remove(failure)
        End Sub
        ''' <summary>
        ''' Only drops the message: the resolution chosen with SetCurrentResolutionType is never
        ''' applied, whereas Revit's ResolveFailure fixes the failure with that current resolution.
        ''' </summary>
        Public Sub ResolveFailure(failure As FailureMessageAccessor)
            mMessages.Remove(failure)
        End Sub
        Public Function GetFailureHandlingOptions() As FailureHandlingOptions
            Return mOptions
        End Function
        Public Sub SetFailureHandlingOptions(options As FailureHandlingOptions)
            mOptions = options
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Events

    Public Class FailuresProcessingEventArgs
        Inherits RevitAPIEventArgs
        Private ReadOnly mAccessor As FailuresAccessor
        Friend mResult As FailureProcessingResult = FailureProcessingResult.Continue
        Friend Sub New(accessor As FailuresAccessor)
            mAccessor = accessor
        End Sub
        Public Function GetFailuresAccessor() As FailuresAccessor
            Return mAccessor
        End Function
        Public Sub SetProcessingResult(result As FailureProcessingResult)
            mResult = result
        End Sub
    End Class

End Namespace
