''' <summary>
''' 処理中画面：呼び出し元の上に進捗バーと処理名を表示する。中止ボタンで CancelClicked が True になる
''' </summary>
Public Class FRM_COM09_001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caption numbers used by SetBarValue and CountUp index this array.
    ''' </summary>
    Private m_astrCaption() As String
    Private WithEvents btnCancel As New Button
    Private lblCaption As New Label
    Private prgBar As New ProgressBar

    ''' <summary>中止ボタンが押されたか</summary>
    Public ReadOnly Property CancelClicked As Boolean = False

    ''' <param name="PI_Owner">呼び出し元の画面</param>
    ''' <param name="PI_CanCancel">中止ボタンを出すか</param>
    ''' <param name="PI_Captions">処理名（SetBarValue と CountUp の番号で選ぶ）</param>
    Public Sub New(ByVal PI_Owner As Form, ByVal PI_CanCancel As Boolean, ByVal PI_Captions() As String)
        ' ShowCaption reads this array's Length, so callers must pass an array, even an empty one.
        m_astrCaption = PI_Captions
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' Without a control box the user cannot close the form; the code that created it must
        ' close it.
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(360, 100)
        Me.Text = gstrPgNm
        lblCaption.SetBounds(12, 10, 336, 20)
        prgBar.SetBounds(12, 34, 336, 20)
        btnCancel.SetBounds(248, 64, 100, 27)
        btnCancel.Text = "中止"
        btnCancel.Visible = PI_CanCancel
        Me.Controls.AddRange({lblCaption, prgBar, btnCancel})
        ' The form starts at 0 of 1 and shows caption 0 if there is one.
        SetBarValue(1, 0, 0)
        ' Show(owner) is modeless: the constructor returns with the form visible above its owner,
        ' and the caller keeps running its work.
        Me.Show(PI_Owner)
    End Sub

    ''' <summary>
    ''' 進捗バーの最大値と現在値、表示する処理名の番号
    ''' </summary>
    Public Sub SetBarValue(ByVal PI_Max As Integer, ByVal PI_Value As Integer, ByVal PI_CaptionIdx As Integer)
        ' Max is raised to at least 1 and Value is capped at Max; SetBarValue(0, 5, 2) gives Max 1
        ' and Value 1.
        prgBar.Maximum = Math.Max(PI_Max, 1)
        prgBar.Value = Math.Min(PI_Value, prgBar.Maximum)
        ShowCaption(PI_CaptionIdx)
    End Sub

    ''' <summary>
    ''' 進捗を1つ進め、番号の処理名を表示する
    ''' </summary>
    Public Sub CountUp(ByVal PI_CaptionIdx As Integer)
        ' Counting stops at Max, so a further CountUp at 10 of 10 changes only the caption.
        prgBar.Value = Math.Min(prgBar.Value + 1, prgBar.Maximum)
        ShowCaption(PI_CaptionIdx)
    End Sub

    Private Sub ShowCaption(ByVal PI_CaptionIdx As Integer)
        ' An out-of-range index leaves the previous caption showing.
        If PI_CaptionIdx >= 0 And PI_CaptionIdx < m_astrCaption.Length Then
            lblCaption.Text = m_astrCaption(PI_CaptionIdx)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' This only raises a flag that is never reset; the running work must poll CancelClicked
        ' and stop on its own.
        _CancelClicked = True
    End Sub

End Class
