' Runs a caller-supplied DoWork handler on a BackgroundWorker once the dialog is shown, and
' reflects its progress on three bars whose captions are the Excel or Word constants, picked by
' which application Utility reports. The worker calls ReportProgress with a value and UserState
' text "kind:max:label", where kind B, S or C picks the bar. When the worker ends, the completion
' handler stores the result or the error and closes the dialog with OK, Cancel or Abort, so the
' caller reads Result or Error after the dialog returns. The cancel button only requests a stop;
' DoWork must check CancellationPending and set e.Cancel for the run to end as Cancel.
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports System.ComponentModel


Public Class ProgressDialog
    Private Property m_oUtility As Utility = Utility.GetInstance

    Private Const LABEL_TOP_EXCEL As String = "ブック全体"
    Private Const LABEL_MIDDLE_EXCEL As String = "シート内"
    Private Const LABEL_BOTTOM_EXCEL As String = "セル内"
    Private Const LABEL_TOP_WORD As String = "ドキュメント全体"
    Private Const LABEL_MIDDLE_WORD As String = "本文"
    Private Const LABEL_BOTTOM_WORD As String = "段落"

#Region "プロパティ"
    Public ReadOnly Property Result() As Object
        Get
            Return _result
        End Get
    End Property

    Public ReadOnly Property [Error]() As Exception
        Get
            Return _error
        End Get
    End Property

    ''' <summary>
    ''' Exposes the worker so code that holds only the dialog can call ReportProgress or check
    ''' CancellationPending.
    ''' </summary>
    Public ReadOnly Property BackgroundWorker() As BackgroundWorker
        Get
            Return Me.BackgroundWorker1
        End Get
    End Property

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The doWork handler is attached here but not run; the work starts only when the form is first
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal caption As String, ByVal doWork As DoWorkEventHandler, ByVal argument As Object)
        Try
            InitializeComponent()

            Me.workerArgument = argument

            Me.Text = caption
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            ' With no control box, the cancel button is the only way to stop the run, and
            ' CancelButton maps Esc to it as well. Setting it gives the button the Cancel result,
            ' which would close the dialog at once, so the button gets none: the dialog closes
            ' when the worker has stopped.
            Me.ControlBox = False
            Me.CancelButton = btnCancel
            Me.btnCancel.DialogResult = Windows.Forms.DialogResult.None

            '初期化
            Me.messageLabel.Text = String.Empty
            Me.PB_Book.Minimum = 0
            ' The argument is the whole-run total as a number or integer text, or Nothing for 0; it
            ' is also passed to the worker.
            Me.PB_Book.Maximum = CInt(argument)
            Me.PB_Book.Value = 0
            ' The sheet and cell bars start with maximum 0 until a report with a maximum sets one.
            Me.PB_Sheet.Minimum = 0
            Me.PB_Sheet.Maximum = 0
            Me.PB_Sheet.Value = 0
            Me.PB_Cell.Minimum = 0
            Me.PB_Cell.Maximum = 0
            Me.PB_Cell.Value = 0

            If Utility.APPNAME_EXCEL = Me.m_oUtility._ThisApp Then
                Me.Label1.Text = LABEL_TOP_EXCEL
                Me.Label2.Text = LABEL_MIDDLE_EXCEL
                Me.Label3.Text = LABEL_BOTTOM_EXCEL
            Else
                Me.Label1.Text = LABEL_TOP_WORD
                Me.Label2.Text = LABEL_MIDDLE_WORD
                Me.Label3.Text = LABEL_BOTTOM_WORD
            End If

            Me.btnCancel.Enabled = True

            ' Both flags are required: ReportProgress throws without the first, and CancelAsync
            ' throws without the second.
            Me.BackgroundWorker1.WorkerReportsProgress = True
            Me.BackgroundWorker1.WorkerSupportsCancellation = True


            AddHandler Shown, AddressOf ProgressDialog_Shown
            AddHandler btnCancel.Click, AddressOf btnCancel_Click

            AddHandler BackgroundWorker1.DoWork, doWork
            AddHandler BackgroundWorker1.ProgressChanged, AddressOf backgroundWorker1_ProgressChanged
            AddHandler BackgroundWorker1.RunWorkerCompleted, AddressOf backgroundWorker1_RunWorkerCompleted

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The worker gets Nothing, so a "B" report must carry a maximum before the book bar can show
    ''' any progress.
    ''' </summary>
    Public Sub New(ByVal formTitle As String, ByVal doWorkHandler As DoWorkEventHandler)
        Me.New(formTitle, doWorkHandler, Nothing)
    End Sub
#End Region

#Region "イベント関数"
    ''' <summary>
    ''' Starting here rather than in the constructor keeps the worker from reporting into the bars
    ''' before the dialog is on screen.
    ''' </summary>
    Private Sub ProgressDialog_Shown(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.BackgroundWorker1.RunWorkerAsync(Me.workerArgument)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Example: ReportProgress(3, "S:10:Sheet1") sets the sheet bar to maximum 10, value 3, and its
    ''' caption to "Sheet1"; ReportProgress(12, "B") keeps the book maximum and clamps the value to
    ''' it.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Dim ProgressGrpArr() As String = Nothing
        Dim BarKind As String = String.Empty
        Dim ProgVal As Integer = e.ProgressPercentage
        Dim MaxInt As Integer = -1
        Dim LabelStr As String = String.Empty

        ' A UserState that is not a string throws here.
        Dim state As String = DirectCast(e.UserState, String)

        Try
            ProgressGrpArr = Split(state, ":")
            ' Four or more parts match no case, so BarKind stays empty and the report changes
            ' nothing.
            Select Case (UBound(ProgressGrpArr))
                Case 0
                    ' A report with no maximum, or with no state at all, keeps the current one.
                    BarKind = ProgressGrpArr(0)   'ブック-総シート数
                Case 1
                    BarKind = ProgressGrpArr(0)
                    ' A maximum that is not integer text throws InvalidCastException, which is
                    ' rethrown from the handler.
                    MaxInt = CType(ProgressGrpArr(1), Integer)

                Case 2
                    BarKind = ProgressGrpArr(0)
                    MaxInt = CType(ProgressGrpArr(1), Integer)
                    LabelStr = ProgressGrpArr(2)
            End Select
            Select Case BarKind
                Case "B"
                    ' MaxInt stays -1 when no maximum was sent, so the current maximum is kept; 0
                    ' is accepted.
                    If 0 <= MaxInt Then
                        Me.PB_Book.Maximum = MaxInt
                    End If
                    ' Value is clamped because setting a ProgressBar value outside Minimum to
                    ' Maximum throws.
                    If ProgVal < Me.PB_Book.Minimum Then
                        Me.PB_Book.Value = Me.PB_Book.Minimum
                    ElseIf Me.PB_Book.Maximum < ProgVal Then
                        Me.PB_Book.Value = Me.PB_Book.Maximum
                    Else
                        Me.PB_Book.Value = ProgVal
                    End If
                    ' An empty label part leaves the caption as it is, so a report cannot clear a
                    ' caption.
                    If String.Empty <> LabelStr Then
                        Me.Label1.Text = LabelStr
                    End If

                ' Same rules as "B", applied to the sheet bar and the second caption.
                Case "S"
                    If 0 <= MaxInt Then
                        Me.PB_Sheet.Maximum = MaxInt
                    End If
                    If ProgVal < Me.PB_Sheet.Minimum Then
                        Me.PB_Sheet.Value = Me.PB_Sheet.Minimum
                    ElseIf Me.PB_Sheet.Maximum < ProgVal Then
                        Me.PB_Sheet.Value = Me.PB_Sheet.Maximum
                    Else
                        Me.PB_Sheet.Value = ProgVal
                    End If
                    If String.Empty <> LabelStr Then
                        Me.Label2.Text = LabelStr
                    End If

                ' Same rules as "B", applied to the cell bar and the third caption.
                Case "C"
                    If 0 <= MaxInt Then
                        Me.PB_Cell.Maximum = MaxInt
                    End If
                    If ProgVal < Me.PB_Cell.Minimum Then
                        Me.PB_Cell.Value = Me.PB_Cell.Minimum
                    ElseIf Me.PB_Cell.Maximum < ProgVal Then
                        Me.PB_Cell.Value = Me.PB_Cell.Maximum
                    Else
                        Me.PB_Cell.Value = ProgVal
                    End If
                    If String.Empty <> LabelStr Then
                        Me.Label3.Text = LabelStr
                    End If
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            ProgressGrpArr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The error is checked before reading e.Result, because Result throws when the run failed or
    ''' was cancelled.
    ''' </summary>
    Private Sub backgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            If Not e.Error Is Nothing Then
                MessageBox.Show(Me, "エラーが発生しました。" & vbCrLf & vbCrLf & e.Error.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me._error = e.Error
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            ElseIf e.Cancelled Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                Me._result = e.Result
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
            ' DialogResult is set first so ShowDialog returns the outcome chosen above.
            Me.Close()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Disabling stops repeated requests; the dialog stays open until DoWork returns.
            Me.btnCancel.Enabled = False
            Me.BackgroundWorker1.CancelAsync()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' Holds the constructor's argument until Shown passes it to RunWorkerAsync.
    ''' </summary>
    Private Property workerArgument() As Object
    Private Property _result() As Object
    Private Property _error() As Exception
#End Region

End Class
