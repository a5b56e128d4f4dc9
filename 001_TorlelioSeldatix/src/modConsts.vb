' Holds the program-wide shared state, the current user and the selected tree node. It also holds
' the integer codes for node types, passwords, controller types, connection methods, recur types,
' minute intervals and history ranges, and the udtAutoPoll structure that the auto-poll code fills
' and summarizes.
Option Explicit On 

Public Module modConsts

    ''' <summary>
    ''' All four user fields are strings, access level and user ID included.
    ''' </summary>
    Public Structure CurrentUser
        Public username As String
        Public accessLevel As String
        Public firstName As String
        Public userId As String
    End Structure

    Public activeUser As CurrentUser

    ''' <summary>
    ''' Created with the module as one instance shared by all forms; the alarm setup button reads
    ''' its nodeIndex as a controller ID.
    ''' </summary>
    Public selectedSeldatixNode As New seldatixNode


    ' Node Types.
    Public Const NODE_NEW As Integer = 0
    ''' <summary>
    ''' NODE_ROOT and NODE_NEW are both 0, so a type code of 0 alone cannot tell them apart.
    ''' </summary>
    Public Const NODE_ROOT As Integer = 0
    Public Const NODE_SYSTEM As Integer = 1
    Public Const NODE_CONTROLLER As Integer = 2
    Public Const NODE_MANUALTESTGROUP As Integer = 3
    Public Const NODE_TEST As Integer = 4

    ' Passwords.
    Public Const PWD_NONE As Integer = 0
    ''' <summary>
    ''' Codes 1 to 11 follow the order of the password members in qryGetController, from Configure
    ''' through User7.
    ''' </summary>
    Public Const PWD_CONFIGURE As Integer = 1
    Public Const PWD_SERVICE As Integer = 2
    Public Const PWD_OBSERVE As Integer = 3
    Public Const PWD_ADMIN As Integer = 4
    Public Const PWD_USER1 As Integer = 5
    Public Const PWD_USER2 As Integer = 6
    Public Const PWD_USER3 As Integer = 7
    Public Const PWD_USER4 As Integer = 8
    Public Const PWD_USER5 As Integer = 9
    Public Const PWD_USER6 As Integer = 10
    Public Const PWD_USER7 As Integer = 11

    ' Controller Types.
    Public Const CONTROLLERTYPE_NONE As Integer = 0
    Public Const CONTROLLERTYPE_AS As Integer = 1
    Public Const CONTROLLERTYPE_FLEX As Integer = 2
    Public Const CONTROLLERTYPE_M5 As Integer = 3
    Public Const CONTROLLERTYPE_M10 As Integer = 4
    Public Const CONTROLLERTYPE_AEGIS As Integer = 5
    Public Const CONTROLLERTYPE_DCM As Integer = 6
    Public Const CONTROLLERTYPE_PROMIX As Integer = 7

    ' Connection Methods.
    Public Const CONNECTMETHOD_NONE As Integer = 0
    Public Const CONNECTMETHOD_MODEM As Integer = 1
    Public Const CONNECTMETHOD_TCPIP As Integer = 2
    Public Const CONNECTMETHOD_SERIAL As Integer = 3
    ''' <summary>
    ''' PPP is 12 rather than 4, so these codes do not form a continuous range.
    ''' </summary>
    Public Const CONNECTMETHOD_PPP As Integer = 12

    ' AutoPoll Recur Types (added for supporting Minutely (6th element).

    Public Const AUTOPOLLRECURTYPE_HOURLY As Integer = 1
    Public Const AUTOPOLLRECURTYPE_DAILY As Integer = 2
    Public Const AUTOPOLLRECURTYPE_WEEKLY As Integer = 3
    Public Const AUTOPOLLRECURTYPE_MONTHLY As Integer = 4
    ''' <summary>
    ''' Yearly has a code but no udtAutoPollRecurType member, so both GetAutoPollSchedSummary
    ''' overloads fall back to their default text for it.
    ''' </summary>
    Public Const AUTOPOLLRECURTYPE_YEARLY As Integer = 5
    Public Const AUTOPOLLRECURTYPE_MINUTELY As Integer = 6

    ''' <summary>
    ''' Members take their values from the constants above, so Hourly is 1 and Minutely is 6.
    ''' </summary>
    Public Enum udtAutoPollRecurType
        Hourly = AUTOPOLLRECURTYPE_HOURLY
        Daily = AUTOPOLLRECURTYPE_DAILY
        Weekly = AUTOPOLLRECURTYPE_WEEKLY
        Monthly = AUTOPOLLRECURTYPE_MONTHLY
        Minutely = AUTOPOLLRECURTYPE_MINUTELY
    End Enum

    'The following is a minutes based schedule.
    Public Const EveryMinute As Integer = 1
    Public Const Every5Minutes As Integer = 5
    Public Const Every15Minutes As Integer = 15
    Public Const Every30Minutes As Integer = 30
    Public Const EveryHour As Integer = 60
    ''' <summary>
    ''' Values are in minutes: 3 * 60 is 180, 6 * 60 is 360, and OnceADay is 1440, which is 24 * 60.
    ''' </summary>
    Public Const Every3Hours As Integer = 3 * 60
    Public Const Every6Hours As Integer = 6 * 60
    Public Const OnceADay As Integer = 1440

    ' Data History Ranges.
    Public Const AUTOPOLLRANGE_ALL = 1
    Public Const AUTOPOLLRANGE_LASTFULLWEEK = 2
    Public Const AUTOPOLLRANGE_LAST24HOURS = 3
    Public Const AUTOPOLLRANGE_LAST7DAYS = 4
    Public Const AUTOPOLLRANGE_LAST14DAYS = 5

    ' AutoPoll Structure
    Public Structure udtAutoPoll
        Dim autoPollID As Integer
        Dim controllerID As Integer
        Dim startDate As Date
        ''' <summary>
        ''' Holds a udtAutoPollRecurType value as a Short, for example 3 for Weekly.
        ''' </summary>
        Dim recurTypeID As Short
        Dim dayOfMonth As Short
        Dim everyXWeek As Short
        Dim everyXDay As Short
        Dim everyXHour As Short
        Dim lastDayOfMonth As Boolean
        Dim runOnSun As Boolean
        Dim runOnMon As Boolean
        Dim runOnTue As Boolean
        Dim runOnWed As Boolean
        Dim runOnThu As Boolean
        Dim runOnFri As Boolean
        Dim runOnSat As Boolean
        Dim getDataHistory As Boolean
        Dim historyRangeID As Integer
        Dim getActiveAlarms As Boolean
        Dim isActive As Boolean
        Dim changesHaveBeenMade As Boolean
        Dim pollForNewAlarms As Boolean
        Dim password As String
        Dim EMailEnabled As Boolean
    End Structure

End Module
