' Declares a parameterless delegate and an action enum whose Opt members mirror the first five,
' offset by 300.
Option Explicit On

Friend Delegate Sub AddNewThread()

Public Enum ActionType_E
    Net_E = 0
    NetBoosting_E = 1
    NetBaggingMean_E = 2
    NetBaggingVote_E = 3
    NetStacking_E = 4
    OptNet_E = 300
    OptNetBoosting_E = 301
    OptNetBaggingMean_E = 302
    OptNetBaggingVote_E = 303
    OptNetStacking_E = 304
    OptNetSet_E = 599
    Nothing_E = 65535
End Enum
