''' <summary>
''' テキスト入力（フォーカスのある間、背景色が変わる）
''' </summary>
Public Class Ctl_GcColorText
    Inherits GrapeCity.Win.Editors.GcTextBox

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
        ' The focus-color handlers are attached once for each text box.
        SetFocusColor(Me)
    End Sub

End Class
