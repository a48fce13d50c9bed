''' <summary>
''' 処理中の進捗を表示するダイアログ（モードレス）
''' </summary>
Public Class WaitDialog

    Public WriteOnly Property MainMsg() As String
        Set(ByVal value As String)
            lblMain.Text = value
        End Set
    End Property

    Public WriteOnly Property SubMsg() As String
        Set(ByVal value As String)
            lblSub.Text = value
        End Set
    End Property

    Public WriteOnly Property ProgressMsg() As String
        Set(ByVal value As String)
            lblProgress.Text = value
        End Set
    End Property

    Public WriteOnly Property ProgressMax() As Integer
        Set(ByVal value As Integer)
            pbProgress.Maximum = value
        End Set
    End Property

    Public WriteOnly Property ProgressMin() As Integer
        Set(ByVal value As Integer)
            pbProgress.Minimum = value
        End Set
    End Property

    ''' <summary>
    ''' A ProgressBar's Step defaults to 10, so set this when each unit of work should advance the
    ''' bar by one.
    ''' </summary>
    Public WriteOnly Property ProgressStep() As Integer
        Set(ByVal value As Integer)
            pbProgress.Step = value
        End Set
    End Property

    ''' <summary>
    ''' The ProgressBar throws if the value lies outside Minimum to Maximum, so set ProgressMin and
    ''' ProgressMax before this.
    ''' </summary>
    Public WriteOnly Property ProgressValue() As Integer
        Set(ByVal value As Integer)
            pbProgress.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Adds ProgressStep to the value; the ProgressBar stops at Maximum instead of throwing, so
    ''' extra calls leave the bar full.
    ''' </summary>
    Public Sub PerformStep()
        pbProgress.PerformStep()
    End Sub

End Class
