Namespace Schedule
''' <summary>
''' Recurrence of an auto-poll schedule as stored in tblAutoPoll.lRecurTypeID (tlkpAutoPollRecurType).
''' MODBUSHEARTBEAT is the minutely alarm poll, whose bActive follows its own checkbox.
''' </summary>
Public Enum RecurType As Short
    HOURLY = 1
    DAILY = 2
    WEEKLY = 3
    MONTHLY = 4
    MODBUSHEARTBEAT = 6
End Enum
End Namespace
