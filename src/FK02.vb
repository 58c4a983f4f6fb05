''' <summary>
''' マスタ区分
''' </summary>
Public Module FK02

    ''' <summary>
    ''' 使用区分：マスタの SIYO_FL で、SiyoOn は使用中（SIYO_FL = 1）の行だけを対象にする
    ''' </summary>
    Public Enum FK02Siyokbn
        SiyoAll = 0
        SiyoOn = 1
    End Enum

End Module
