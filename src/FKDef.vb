''' <summary>
''' 共通定数・区分
''' </summary>
Public Module FKDef

    ''' <summary>正常終了</summary>
    Public Const RTN_OK As Integer = 0
    ''' <summary>異常終了</summary>
    Public Const RTN_ERR As Integer = -255

    ''' <summary>
    ''' 許可区分（運用設定の有り／無し）
    ''' </summary>
    Public Enum genmKyokaKbn
        Nasi = 0
        Ari = 1
    End Enum

End Module
