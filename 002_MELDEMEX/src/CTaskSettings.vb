''' <summary>
''' Serializable data holders for a scheduled transfer task and for a single remote path entry. Each
''' constructor fills its field groups with defaults through private init routines, so a newly built
''' object is fully populated before it is stored or serialized. Time-based defaults such as the
''' start date, end date and until time take the clock at the moment of construction.
''' </summary>
<Serializable()> _
Public Class CTasksettings
    'Default values
    Public TaskSettings As Task
    Public ScheduleSettings As Schedule
    Public ActionSettings As Action
    ''' <summary>
    ''' The 23-space initializers run before the constructor body, which then sets both run times to
    ''' an empty string, so a new object holds "".
    ''' </summary>
    Public LastRunTime As String = Space(23)
    Public NextRunTime As String = Space(23)
    Public WeeklyProperties As Weekly
    Public MonthlyProperties As Monthly
    Public AdvancedProperties As Advanced

    Public Sub New()
        TaskInit()
        ScheduleInit()
        ActionInit()
        WeeklyInit()
        MonthlyInit()
        AdvancedInit()
        LastRunTime = ""
        NextRunTime = ""
    End Sub
    ''' <summary>
    ''' Every weekday starts enabled, so a new weekly schedule covers all seven days until it is
    ''' changed.
    ''' </summary>
    Private Sub WeeklyInit()
        WeeklyProperties.Monday = True
        WeeklyProperties.TuesDay = True
        WeeklyProperties.Wednesday = True
        WeeklyProperties.Thursday = True
        WeeklyProperties.Friday = True
        WeeklyProperties.Saturday = True
        WeeklyProperties.Sunday = True
    End Sub
    ''' <summary>
    ''' The defaults pick day 1 of the month with all twelve months enabled; Type, WeekNumber and
    ''' WeekDay start at 0.
    ''' </summary>
    Private Sub MonthlyInit()
        MonthlyProperties.Type = 0
        MonthlyProperties.DayOfMonth = 1
        MonthlyProperties.WeekNumber = 0
        MonthlyProperties.WeekDay = 0
        MonthlyProperties.January = True
        MonthlyProperties.February = True
        MonthlyProperties.March = True
        MonthlyProperties.April = True
        MonthlyProperties.May = True
        MonthlyProperties.June = True
        MonthlyProperties.July = True
        MonthlyProperties.August = True
        MonthlyProperties.September = True
        MonthlyProperties.October = True
        MonthlyProperties.November = True
        MonthlyProperties.december = True
    End Sub
    ''' <summary>
    ''' The end date and repeat both start switched off, yet EndDate and UntilTime still get
    ''' construction-time values: today's date and the current time.
    ''' </summary>
    Private Sub AdvancedInit()
        AdvancedProperties.IsEndDateSpecified = False
        AdvancedProperties.EndDate = Today
        AdvancedProperties.IsRepeatEnabled = False
        AdvancedProperties.RepeatFrequency = 10
        AdvancedProperties.RepeatType = 1
        AdvancedProperties.UntilTime = Now
    End Sub
    Private Sub TaskInit()
        TaskSettings.Site = ""
        TaskSettings.Name = ""
        TaskSettings.Enabled = True
        TaskSettings.Delete = False
    End Sub
    ''' <summary>
    ''' The start date takes the current time when the object is built, and the frequency starts at
    ''' 1.
    ''' </summary>
    Private Sub ScheduleInit()
        ScheduleSettings.ScheduleType = 0
        ScheduleSettings.StartDate = Now
        ScheduleSettings.Frequency = 1
    End Sub
    Private Sub ActionInit()
        ActionSettings.ActionType = 0
        ActionSettings.LocalName = ""
        ActionSettings.IsLocalFolder = True
        ActionSettings.UseTMLog = False
        ActionSettings.TMLogPath = ""
        ActionSettings.RemotePathCount = 0
    End Sub
End Class
<Serializable()> _
Public Class CRemotePath
    'Remote object properties
    Public RemoteProperties As Remote
    Public Sub New()
        remoteinit()
    End Sub
    Private Sub remoteinit()
        'Remote object properties
        RemoteProperties.Remotepath = ""
        RemoteProperties.Remoteisfolder = True
        RemoteProperties.Filecreatedtime = False
        ' LocalTime and ServerTime both take the current time when the object is built.
        RemoteProperties.LocalTime = Now
        RemoteProperties.ServerTime = Now
        RemoteProperties.Time = 5
        RemoteProperties.Timeunit = 0
        RemoteProperties.choose = 0
        RemoteProperties.levelofrootfolder = 0
        RemoteProperties.foldername = ""
    End Sub
End Class
