' Holds the settings of one schedule entry that repeats every given number of minutes, kept in
' plain fields behind properties that do no checks, so any value, including a zero or negative
' interval, is stored exactly as given.
Namespace Schedule
Public Class AutoPollMinutely
    Private _everyXMinutes As Integer
    Private _autoPollMinutelyID As Integer
    Private _autoPollID As Integer
    Private _controllerID As Integer
    Private _startDate As DateTime
    Private _failedRuntime As DateTime
    Private _recurTypeID As Integer
    Private _active As Boolean
    Private _getDataHistory As Boolean = False
    Private _getActiveAlarms As Boolean = True
    ''' <summary>
    ''' Like the other DateTime fields, this stays at DateTime.MinValue until a caller sets it, so
    ''' an unset time reads the same as that value.
    ''' </summary>
    Private _lastRuntime As DateTime
    Private _emailOut As Boolean
    ''' <summary>
    ''' Starts as an empty list, so EmailList is never Nothing unless a caller assigns Nothing to
    ''' it.
    ''' </summary>
    Private _emailList As New ArrayList
    Private _password As String

    Public Property Password() As String
        Get
            Return _password
        End Get
        Set(ByVal Value As String)
            _password = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the same ArrayList instance the object holds, so adding or removing
    ''' addresses through it changes this schedule directly, and the setter swaps in the caller's
    ''' list without copying it.
    ''' </summary>
    Public Property EmailList() As ArrayList
        Get
            Return _emailList
        End Get
        Set(ByVal value As ArrayList)
            _emailList = value
        End Set
    End Property

    ''' <summary>
    ''' The interval in minutes is stored with no range check.
    ''' </summary>
    Public Property EveryXMinutes() As Integer
        Get
            Return _everyXMinutes
        End Get
        Set(ByVal Value As Integer)
            _everyXMinutes = Value
        End Set
    End Property

    Public Property AutoPollMinutelyID() As Integer
        Get
            Return _autoPollMinutelyID
        End Get
        Set(ByVal Value As Integer)
            _autoPollMinutelyID = Value
        End Set
    End Property

    Public Property AutoPollID() As Integer
        Get
            Return _autoPollID
        End Get
        Set(ByVal Value As Integer)
            _autoPollID = Value
        End Set
    End Property

    Public Property ControllerID() As Integer
        Get
            Return _controllerID
        End Get
        Set(ByVal Value As Integer)
            _controllerID = Value
        End Set
    End Property

    Public Property StartDate() As DateTime
        Get
            Return _startDate
        End Get
        Set(ByVal Value As DateTime)
            _startDate = Value
        End Set
    End Property

    Public Property FailedRuntime() As DateTime
        Get
            Return _failedRuntime
        End Get
        Set(ByVal Value As DateTime)
            _failedRuntime = Value
        End Set
    End Property

    Public Property RecurTypeID() As Integer
        Get
            Return _recurTypeID
        End Get
        Set(ByVal Value As Integer)
            _recurTypeID = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal Value As Boolean)
            _active = Value
        End Set
    End Property

    ''' <summary>
    ''' Always returns False whatever the object's state, and there is no setter to change it.
    ''' </summary>
    Public ReadOnly Property GetDataHistory() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Always returns True. Like GetDataHistory, it is fixed and cannot be set.
    ''' </summary>
    Public ReadOnly Property GetActiveAlarms() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property LastRuntime() As DateTime
        Get
            Return _lastRuntime
        End Get
        Set(ByVal Value As DateTime)
            _lastRuntime = Value
        End Set
    End Property

    Public Property EmailOut() As Boolean
        Get
            Return _emailOut
        End Get
        Set(ByVal value As Boolean)
            _emailOut = value
        End Set
    End Property

End Class
End Namespace
