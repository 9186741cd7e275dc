''' <summary>
''' Selects the message-box icon and buttons that GiveMsg shows.
''' </summary>
Friend Enum BtMsgType
    BtError = 0
    BtMessage = 1
    BtQuestion = 2
    BtAbortRetry = 3
End Enum
