''' <summary>The states of an SMS row (table SMS, Status), as the modem's SMS module sets them.</summary>
Public Enum SMSStatus
    等待发送 = 0
    发送失败 = 7
    发送成功 = 9
End Enum
