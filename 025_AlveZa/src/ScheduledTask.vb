''' <summary>
''' A task of ScheduledTask.xml: when it runs and what it does, as the numbers its Task row
''' stores (Mode, RepeatingMode, Action, TriggerType).
''' </summary>
Public Class ScheduledTask
    Public Enum ScheduleType
        Daily
        Weekly
    End Enum

    Public Enum RepeatingType
        Specific_Time
        Interval
    End Enum

    Public Enum ActionType
        ClearCopy
        CommandLine
        FunctionTrigger
        PLCWrite
    End Enum

    Public Enum TriggerType
        Manual
        Scheduled
    End Enum
End Class
