Namespace ProgramMaintenanceWebService

    ''' <summary>
    ''' 更新プログラム（UTL3PM02）の終了コード。UTL3PM02 の EndTypeEnum と同じ値。
    ''' </summary>
    Public Enum ReturnCodeEnum
        Success = 0
        UserCancel = 1
        AbnormalEnd = 2
        [Continue] = 3
        UpDate = 4
    End Enum

End Namespace
