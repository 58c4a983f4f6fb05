''' <summary>
''' コンボボックス（フォーカスのある間、背景色が変わる）。項目は表示文字列と値（Tag）の組
''' </summary>
Public Class Ctl_GcColorCombo
    Inherits GrapeCity.Win.Editors.GcComboBox

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
        ' The focus-color handlers are attached once for each combo box.
        SetFocusColor(Me)
    End Sub

    ''' <summary>
    ''' 項目を追加する
    ''' </summary>
    ''' <param name="PI_Text">表示文字列</param>
    ''' <param name="PI_Tag">値（SelectedItem.Tag で取り出す）</param>
    Public Sub AddList(ByVal PI_Text As String, ByVal PI_Tag As Object)
        ' Items are appended in call order, with no check for a repeated text or value.
        Me.Items.Add(New GrapeCity.Win.Editors.ListItem(PI_Text, PI_Tag))
    End Sub

End Class
