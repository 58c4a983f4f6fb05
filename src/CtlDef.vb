''' <summary>
''' 画面コントロールの共通処理（ショートカット、ドロップダウン判定、フォーカス色、スプレッドの設定）
''' </summary>
Public Module CtlDef

    ''' <summary>フォーカスのある入力コントロールの背景色</summary>
    Private ReadOnly C_FOCUS_BACKCOLOR As Color = Color.FromArgb(255, 255, 192)
    ''' <summary>スプレッドの選択行の背景色</summary>
    Private ReadOnly C_SPREAD_SELECTCOLOR As Color = Color.FromArgb(51, 153, 153)

#Region "ショートカット"
    ''' <summary>
    ''' 画面の入力コントロール（テキスト、コンボ、ラジオ、チェック）に、Enter で次の入力へ、
    ''' Shift+Enter で前の入力へ移動するショートカットを設定する。ドロップダウンが開いている間は
    ''' キーをドロップダウンに任せる。ファンクションキーは設定しない
    ''' </summary>
    ''' <param name="PI_Form">対象の画面</param>
    ''' <param name="PI_GcShortcut">画面の GcShortcut</param>
    ''' <param name="PI_ExceptControls">Enter を自分で処理するコントロール（Nothing=なし）</param>
    ''' <param name="PI_ShiftEnterBack">True=Shift+Enter で前の入力へ戻る</param>
    Public Sub SetShortcuts(ByVal PI_Form As Form, ByVal PI_GcShortcut As GrapeCity.Win.Editors.GcShortcut,
                            ByVal PI_ExceptControls() As Control, ByVal PI_ShiftEnterBack As Boolean)
        ' InputControls recurses into containers, so inputs inside panels or group boxes are
        ' included.
        For Each ctl As Control In InputControls(PI_Form)
            ' Excluded controls get no shortcut from this loop, so their own Enter handling stays
            ' in effect.
            If PI_ExceptControls IsNot Nothing AndAlso PI_ExceptControls.Contains(ctl) Then Continue For

            ' The lambda captures PI_Form, and MoveFocus's Boolean result is returned to
            ' GcShortcut as the shortcut's result.
            PI_GcShortcut.SetShortcut(ctl, Keys.Enter, Function(c) MoveFocus(PI_Form, c, True))
            If PI_ShiftEnterBack Then
                PI_GcShortcut.SetShortcut(ctl, Keys.Shift Or Keys.Enter, Function(c) MoveFocus(PI_Form, c, False))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 次（PI_Forward=False は前）の入力へフォーカスを移す
    ''' </summary>
    ''' <returns>True=移動した、False=ドロップダウンが開いているので何もしない</returns>
    Private Function MoveFocus(ByVal PI_Form As Form, ByVal PI_Control As Control, ByVal PI_Forward As Boolean) As Boolean
        ' Only a standard ComboBox is detected; any other control type counts as closed.
        If GetCustomControlIsDroppedDown(PI_Control) Then Return False

        ' The arguments tabStopOnly, nested and wrap are all True, so focus skips controls with
        ' TabStop off, enters child containers, and wraps from the last control to the first.
        PI_Form.SelectNextControl(PI_Control, PI_Forward, True, True, True)
        Return True
    End Function

    ''' <summary>
    ''' The search is depth-first in Controls order, and a matching control's own children are not
    ''' searched; the focus order itself comes from SelectNextControl, not from this order.
    ''' </summary>
    Private Iterator Function InputControls(ByVal PI_Parent As Control) As IEnumerable(Of Control)
        For Each ctl As Control In PI_Parent.Controls
            ' Any control that is not one of these four types is treated as a container and
            ' searched.
            If TypeOf ctl Is TextBoxBase OrElse TypeOf ctl Is ComboBox OrElse
               TypeOf ctl Is RadioButton OrElse TypeOf ctl Is CheckBox Then
                Yield ctl
            Else
                For Each child As Control In InputControls(ctl)
                    Yield child
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' コントロールのドロップダウンが開いているか
    ''' </summary>
    ''' <returns>True=開いている</returns>
    Public Function GetCustomControlIsDroppedDown(ByVal PI_Control As Control) As Boolean
        Dim cbo As ComboBox = TryCast(PI_Control, ComboBox)
        ' TryCast gives Nothing for other types, so any non-ComboBox returns False.
        Return cbo IsNot Nothing AndAlso cbo.DroppedDown
    End Function
#End Region

#Region "フォーカス色"
    ''' <summary>
    ''' フォーカスのある間、コントロールの背景色をフォーカス色にする（Ctl_Color* の共通処理）
    ''' </summary>
    Friend Sub SetFocusColor(ByVal PI_Control As Control)
        ' Both handlers share this variable; Enter refreshes it each time, so a color set while
        ' the control was unfocused is what Leave restores.
        Dim colBack As Color = PI_Control.BackColor

        AddHandler PI_Control.Enter, Sub()
                                         ' The color is saved at Enter rather than only at setup,
                                         ' so a BackColor assigned after construction is
                                         ' preserved.
                                         colBack = PI_Control.BackColor
                                         PI_Control.BackColor = C_FOCUS_BACKCOLOR
                                     End Sub
        ' Each constructor calls this once, so each instance has exactly one Enter/Leave pair.
        AddHandler PI_Control.Leave, Sub() PI_Control.BackColor = colBack
    End Sub
#End Region

#Region "スプレッド"
    ''' <summary>
    ''' スプレッドの選択行の色を設定する
    ''' </summary>
    Public Sub SetFocusIndicator(ByVal PI_Spread As FarPoint.Win.Spread.FpSpread)
        PI_Spread.SelectionBackColor = C_SPREAD_SELECTCOLOR
    End Sub

    ''' <summary>
    ''' スプレッドのキー操作を変更する。Tab／Shift+Tab はセルを移らず、次／前のコントロールへ移る
    ''' </summary>
    Public Sub ChangeInputmap(ByVal PI_Spread As FarPoint.Win.Spread.FpSpread)
        PI_Spread.StandardTab = True
    End Sub

    ''' <summary>
    ''' 文字列セルの名前付きスタイルを登録する（同名は置き換える）
    ''' </summary>
    ''' <param name="PI_Spread">対象のスプレッド</param>
    ''' <param name="PI_StyleName">スタイル名</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <param name="PI_MaxLength">最大文字数</param>
    ''' <param name="PI_Locked">True=入力不可</param>
    ''' <param name="PI_HAlign">横位置</param>
    ''' <param name="PI_VAlign">縦位置</param>
    ''' <returns>0:正常/0以外:エラー</returns>
    Public Function AddNamedStyle_Text(ByVal PI_Spread As FarPoint.Win.Spread.FpSpread, ByVal PI_StyleName As String,
                                       ByRef PO_ErrMsg As String, ByVal PI_MaxLength As Integer, ByVal PI_Locked As Boolean,
                                       ByVal PI_HAlign As FarPoint.Win.Spread.CellHorizontalAlignment,
                                       ByVal PI_VAlign As FarPoint.Win.Spread.CellVerticalAlignment) As Integer
        ' The style is created by name, and AddNamedStyle replaces any registered style of the
        ' same name.
        Dim sty As New FarPoint.Win.Spread.NamedStyle(PI_StyleName)
        sty.MaxLength = PI_MaxLength
        sty.Locked = PI_Locked
        sty.HorizontalAlignment = PI_HAlign
        sty.VerticalAlignment = PI_VAlign

        Return AddNamedStyle(PI_Spread, sty, PO_ErrMsg)
    End Function

    ''' <summary>
    ''' 数値セルの名前付きスタイルを登録する（同名は置き換える）
    ''' </summary>
    ''' <param name="PI_Spread">対象のスプレッド</param>
    ''' <param name="PI_StyleName">スタイル名</param>
    ''' <param name="PI_DecimalPlaces">小数桁数</param>
    ''' <param name="PI_MinValue">最小値（表示専用の一覧では入力がないため使わない）</param>
    ''' <param name="PI_MaxValue">最大値（同上）</param>
    ''' <param name="PI_Separator">True=3桁区切りを付ける</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <param name="PI_Locked">True=入力不可</param>
    ''' <param name="PI_ShowZero">True=0 を表示する、False=0 は空白</param>
    ''' <param name="PI_ShowNegative">True=負数にマイナス記号を付ける</param>
    ''' <param name="PI_HAlign">横位置</param>
    ''' <param name="PI_VAlign">縦位置</param>
    ''' <param name="PI_LeadingZero">No=小数のとき 1 未満の整数部の 0 を表示しない</param>
    ''' <returns>0:正常/0以外:エラー</returns>
    Public Function AddNamedStyle_Currency(ByVal PI_Spread As FarPoint.Win.Spread.FpSpread, ByVal PI_StyleName As String,
                                           ByVal PI_DecimalPlaces As Integer, ByVal PI_MinValue As Double, ByVal PI_MaxValue As Double,
                                           ByVal PI_Separator As Boolean, ByRef PO_ErrMsg As String, ByVal PI_Locked As Boolean,
                                           ByVal PI_ShowZero As Boolean, ByVal PI_ShowNegative As Boolean,
                                           ByVal PI_HAlign As FarPoint.Win.Spread.CellHorizontalAlignment,
                                           ByVal PI_VAlign As FarPoint.Win.Spread.CellVerticalAlignment,
                                           ByVal PI_LeadingZero As FarPoint.Win.Spread.CellType.LeadingZero) As Integer
        Dim strInt As String = If(PI_Separator, "#,##0", "0")
        ' Replacing the integer part's last "0" with "#" drops the leading zero. With separators
        ' and 2 places, "#,##0" becomes "#,###", giving "#,###.00". This happens only when there
        ' are decimals, so integer formats keep "0".
        If PI_DecimalPlaces > 0 AndAlso PI_LeadingZero = FarPoint.Win.Spread.CellType.LeadingZero.No Then
            strInt = strInt.Substring(0, strInt.Length - 1) & "#"
        End If
        ' For example, 3 places without a separator gives "0.000".
        Dim strFmt As String = strInt & If(PI_DecimalPlaces > 0, "." & New String("0"c, PI_DecimalPlaces), "")

        Dim sty As New FarPoint.Win.Spread.NamedStyle(PI_StyleName)
        ' The sections are positive;negative;zero. For example, strFmt "#,##0" with ShowNegative
        ' True and ShowZero False gives "#,##0;-#,##0;''"; ShowNegative False leaves "-" out of
        ' the second section, and ShowZero True omits the third.
        sty.NumberFormat = strFmt & ";" & If(PI_ShowNegative, "-", "") & strFmt & If(PI_ShowZero, "", ";''")
        sty.Locked = PI_Locked
        sty.HorizontalAlignment = PI_HAlign
        sty.VerticalAlignment = PI_VAlign

        Return AddNamedStyle(PI_Spread, sty, PO_ErrMsg)
    End Function

    Private Function AddNamedStyle(ByVal PI_Spread As FarPoint.Win.Spread.FpSpread, ByVal PI_Style As FarPoint.Win.Spread.NamedStyle,
                                   ByRef PO_ErrMsg As String) As Integer
        ' The result starts as RTN_ERR, so an exception before Add leaves an error result.
        Dim intRet As Integer = RTN_ERR

        Try
            ' Removing an existing name first lets a second registration redefine the style.
            If PI_Spread.NamedStyles.Contains(PI_Style.Name) Then
                PI_Spread.NamedStyles.Remove(PI_Style.Name)
            End If
            PI_Spread.NamedStyles.Add(PI_Style)

            intRet = RTN_OK

        Catch ex As Exception
            ' GetFrame(0) is this method's own frame, so the message ends with this module's type
            ' and "AddNamedStyle", not the caller.
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try

        Return intRet
    End Function
#End Region

End Module
