''' <summary>
''' Shared-only holder. The private constructor prevents instances.
''' </summary>
Public NotInheritable Class AutoUpdateManager

    Public Shared Event OnUpdateProcessStarted As EventHandler(Of EventArgs)
    Public Shared Event OnUpdateProcessStopped As EventHandler(Of EventArgs)
    Private Shared fUpdating As Boolean = False

    Private Sub New()
    End Sub

    Public Shared Property UpdatingNow As Boolean
        Get
            Return fUpdating
        End Get
        Set(ByVal value As Boolean)
            ' Each set mirrors the value into Project.Updating. True raises Started and False
            ' raises Stopped, even when the value has not changed.
            fUpdating = value
            Project.Updating = value
            If fUpdating Then
                RaiseUpdateProcessStartedEvent()
            Else
                RaiseUpdateProcessStoppedEvent()
            End If

        End Set
    End Property

    Public Shared Sub RaiseUpdateProcessStoppedEvent()
        RaiseEvent OnUpdateProcessStopped(Nothing, New EventArgs)
    End Sub

    Public Shared Sub RaiseUpdateProcessStartedEvent()
        RaiseEvent OnUpdateProcessStarted(Nothing, New EventArgs)
    End Sub

End Class
