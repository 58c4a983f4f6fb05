''' <summary>
''' 印刷プレビュー。帳票のページを表示して印刷し、出力した内容を作業フォルダに .xlsx で残す。
''' </summary>
Public Class FRM_COM01_Preview
    Inherits Form

    ''' <summary>
    ''' The controls are built in the constructor rather than by a designer.
    ''' </summary>
    Friend WithEvents ViewerControl1 As AdvanceSoftware.VBReport8.ViewerControl
    Friend WithEvents btnPrint As Button
    Friend WithEvents btnClose As Button

    ''' <summary>
    ''' m_FileName has no extension; SetDocument adds ".xlsx" when saving.
    ''' </summary>
    Private ReadOnly m_FileName As String
    Private ReadOnly m_PrinterNm As String

    ''' <param name="PI_Title">画面タイトル</param>
    ''' <param name="PI_FileName">出力ファイル名 (拡張子なし)</param>
    ''' <param name="PI_PrinterNm">印刷先プリンタ名</param>
    Public Sub New(ByVal PI_Title As String, ByVal PI_FileName As String, ByVal PI_PrinterNm As String)
        m_FileName = PI_FileName
        m_PrinterNm = PI_PrinterNm

        Me.Text = PI_Title
        Me.Size = New Size(900, 700)
        Me.StartPosition = FormStartPosition.CenterParent

        ViewerControl1 = New AdvanceSoftware.VBReport8.ViewerControl With {.Dock = DockStyle.Fill}
        btnPrint = New Button With {.Text = "印刷", .Location = New Point(8, 6), .Size = New Size(90, 28)}
        btnClose = New Button With {.Text = "閉じる", .Location = New Point(106, 6), .Size = New Size(90, 28)}
        Dim pnlButton As New Panel With {.Dock = DockStyle.Top, .Height = 40}
        pnlButton.Controls.AddRange({btnPrint, btnClose})
        ' The Fill viewer is added before the Top panel so that the panel takes its 40-pixel strip
        ' first and the viewer fills the rest instead of sitting under the buttons.
        Me.Controls.Add(ViewerControl1)
        Me.Controls.Add(pnlButton)
        ' Esc clicks btnClose, which closes a modal preview with Cancel.
        Me.CancelButton = btnClose
    End Sub

    ''' <summary>
    ''' 表示・印刷する帳票をセットし、出力ファイル名に .xlsx で保存する。
    ''' </summary>
    Public Sub SetDocument(ByVal PI_Document As AdvanceSoftware.VBReport8.ReportDocument)
        ' The viewer takes the document even when it is Nothing, which clears the view; saving is
        ' skipped in that case.
        ViewerControl1.Document = PI_Document
        If PI_Document IsNot Nothing Then
            ' The file is written as soon as the document is set, before any printing, so it
            ' exists even if the user closes without printing; a SaveAs exception goes to the
            ' caller.
            PI_Document.SaveAs(m_FileName & ".xlsx")
        End If
    End Sub

    ''' <summary>
    ''' 表示せずにプリンタへ印刷する。
    ''' </summary>
    Public Sub PrintDirect()
        ' This works without the form being shown, but SetDocument must be called first so the
        ' viewer has something to print.
        ViewerControl1.Print(m_PrinterNm)
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim strMsg As String = ""

        Try
            Me.PrintDirect()
            ' OK is set only after printing succeeds, which closes a modal dialog; on failure the
            ' form stays open and a message is shown.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            ' As elsewhere, frame 0 names btnPrint_Click itself, not the place inside printing
            ' that threw.
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            ' An empty message means printing succeeded, so nothing is shown.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
