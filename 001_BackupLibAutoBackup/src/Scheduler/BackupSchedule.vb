Imports BackupLib.AutoBackup.Scheduler.BackupSchedule.BS_OccuranceEnum
Namespace Scheduler
    ''' <summary>
    ''' Holds one backup schedule and converts it to and from a six-field cron expression in the
    ''' order second, minute, hour, day of month, month, day of week. Every built expression puts
    ''' "?" in exactly one of the two day fields.
    ''' </summary>
    Public Class BackupSchedule
        ''' <summary>
        ''' Enumeration for day of week in scheddule interval
        ''' </summary>
        Public Enum BS_IntervalDayOfWeekEnum
            ''' <summary>
            ''' These numbers are written unchanged into monthly expressions, so Tuesday with
            ''' WeekOfMonth Second builds "2#2". WeekDays stores them as comma-separated text, such
            ''' as "1,3".
            ''' </summary>
            Unspecified = -1
            Sunday = 0
            Monday = 1
            Tuesday = 2
            Wedenesday = 3
            Thursday = 4
            Friday = 5
            Saturday = 6
        End Enum

        ''' <summary>
        ''' Enumeration for type of schedule clock interval
        ''' </summary>
        Public Enum BS_IntervalClockEnum
            ''' <summary>
            ''' The builders use the repeat interval only when this is Hour. -1 means no repeat
            ''' clock is set.
            ''' </summary>
            Unspecified = -1
            Hour = 2
        End Enum

        ''' <summary>
        ''' Enumeration for week number for the month
        ''' </summary>
        Public Enum BS_IntervalWeekOfMonthEnum
            ''' <summary>
            ''' In a monthly expression, First to Fourth become "#1" to "#4" after the day number,
            ''' and Last becomes the suffix "L".
            ''' </summary>
            Unspecified = -1
            First = 1
            Second = 2
            Third = 3
            Fourth = 4
            Last = 5
        End Enum

        ''' <summary>
        ''' Enumeration for scheduler occurance
        ''' </summary>
        Public Enum BS_OccuranceEnum
            ''' <summary>
            ''' With Unspecified, BuildCronExpression matches no case and returns an empty string.
            ''' </summary>
            Unspecified = -1
            Daily = 1
            Weekly = 2
            Monthly = 3
        End Enum

        Private __enmDayOfWeek As BS_IntervalDayOfWeekEnum
        Private __enmOccurance As BS_OccuranceEnum
        ''' <summary>
        ''' Occurance of schedule
        ''' </summary>
        Public Property Occurance As BS_OccuranceEnum
            Get
                Return __enmOccurance
            End Get
            Set(value As BS_OccuranceEnum)
                __enmOccurance = value
            End Set
        End Property

        Private __dtStartTime As Date
        ''' <summary>
        ''' Represents the time for start task 
        ''' </summary>
        Public Property StartTime As Date
            Get
                Return __dtStartTime
            End Get
            Set(value As Date)
                __dtStartTime = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for RepeatDays, which only daily schedules use. Values above 1 become
        ''' "1/n" in the day-of-month field. 0 or 1 leaves that field as "?", so the task runs every
        ''' day.
        ''' </summary>
        Private __intRepeatDays As Integer
        ''' <summary>
        ''' Days interval
        ''' </summary>
        Public Property RepeatDays As Integer
            Get
                Return __intRepeatDays
            End Get
            Set(value As Integer)
                __intRepeatDays = value
            End Set
        End Property


        Private __intRepeatWeek As Integer
        ''' <summary>
        ''' Weeks interval
        ''' </summary>
        Public Property RepeatWeek As Integer
            Get
                Return __intRepeatWeek
            End Get
            Set(value As Integer)
                __intRepeatWeek = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for WeekDays, a comma-separated list of BS_IntervalDayOfWeekEnum numbers.
        ''' For example, "1,5" means Monday and Friday. Weekly builds turn each number into its
        ''' three-letter name.
        ''' </summary>
        Private __strWeekDays As String
        ''' <summary>
        ''' Represent week days
        ''' </summary>
        Public Property WeekDays As String
            Get
                Return __strWeekDays
            End Get
            Set(value As String)
                __strWeekDays = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for DayOfMonth. Monthly builds use it only when WeekOfMonth is
        ''' Unspecified, and then write it as the day-of-month field.
        ''' </summary>
        Private __intDayOfMonth As Integer
        ''' <summary>
        ''' Represents day of month
        ''' </summary>
        Public Property DayOfMonth As Integer
            Get
                Return __intDayOfMonth
            End Get
            Set(value As Integer)
                __intDayOfMonth = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for RepeatMonths. The DayOfWeek property that follows is read by monthly
        ''' builds only when WeekOfMonth is not Unspecified.
        ''' </summary>
        Private __strRepeatMonths As String
        ''' <summary>
        ''' Represent day of week in an particular interval
        ''' </summary>
        Public Property DayOfWeek As BS_IntervalDayOfWeekEnum
            Get
                Return __enmDayOfWeek
            End Get
            Set(value As BS_IntervalDayOfWeekEnum)
                __enmDayOfWeek = value
            End Set
        End Property

        ''' <summary>
        ''' Represents months interval
        ''' </summary>
        Public Property RepeatMonths As String
            Get
                Return __strRepeatMonths
            End Get
            Set(value As String)
                __strRepeatMonths = value
            End Set
        End Property

        Private __enmWeekOfMonth As BS_IntervalWeekOfMonthEnum
        ''' <summary>
        ''' Represents week of month
        ''' </summary>
        Public Property WeekOfMonth As BS_IntervalWeekOfMonthEnum
            Get
                Return __enmWeekOfMonth
            End Get
            Set(value As BS_IntervalWeekOfMonthEnum)
                __enmWeekOfMonth = value
            End Set
        End Property

        ''' <summary>
        ''' Backing field for RepeatInterval. When RepeatTask is set with an Hour clock, this is the
        ''' hour step. Start hour 2 with interval 4 gives "2/4", which fires at 2, 6, 10, 14, 18 and
        ''' 22 and starts again at 2 the next day.
        ''' </summary>
        Private __intRepeatInterval As Integer
        ''' <summary>
        ''' A value indicating if task needs to repeat in between start time 
        ''' and end time of that day
        ''' </summary>
        Public Property RepeatTask As Boolean
            Get
                Return __blnRepeatTask
            End Get
            Set(value As Boolean)
                __blnRepeatTask = value
            End Set
        End Property

        Private __blnRepeatTask As Boolean
        ''' <summary>
        ''' Interval at which task needs to be repeated
        ''' </summary>
        Public Property RepeatInterval As Integer
            Get
                Return __intRepeatInterval
            End Get
            Set(value As Integer)
                __intRepeatInterval = value
            End Set
        End Property

        Private __enmRepeatIntervalClock As BS_IntervalClockEnum
        ''' <summary>
        ''' Represents the scale of interval like hours
        ''' </summary>
        Public Property RepeatIntervalClock As BS_IntervalClockEnum
            Get
                Return __enmRepeatIntervalClock
            End Get
            Set(value As BS_IntervalClockEnum)
                __enmRepeatIntervalClock = value
            End Set
        End Property

        ''' <summary>
        ''' Constructor for BackupSchedule
        ''' </summary>
        Public Sub New()
            ' Sets the "not set" defaults, so BuildCronExpression on a fresh instance returns an
            ' empty string.
            Call __Initialize()
        End Sub

        ''' <summary>
        ''' Constructor for BackupSchedule class with parameter
        ''' </summary>
        Public Sub New(ByVal CronExpression As String)
            ' ParseCronExpression resets the properties itself before reading. Any parse error
            ' comes out of this constructor.
            Try

                Call ParseCronExpression(CronExpression)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Parses a cron expression and populates its occurance and it's interval
        ''' </summary>
        Public Function ParseCronExpression(ByVal Expression As String) As Boolean

            ' Expects at least six space-separated fields: second, minute, hour, day of month,
            ' month, day of week. Fewer fields throw IndexOutOfRangeException. RemoveEmptyEntries
            ' collapses runs of spaces.
            Try
                ' strParts and strClockHandler are variable for handling  clock details,start time and repeat clock

                Dim strParts() As String = {}
                Dim strClockHandler() As String = {}

                ' Resets the properties that __Initialize covers, so a reused instance does not
                ' keep an earlier occurrence or repeat setting.
                Call __Initialize()

                strParts = Expression.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                'trim all strings to prevent any space error
                For Each part As String In strParts
                    Trim(part)
                Next

                'It's a daily cron expression
                If ((strParts(3) = "?") OrElse (strParts(3) = "*") Or strParts(3).Contains("/")) AndAlso
             (strParts(4) = "*") AndAlso
             (strParts(5) = "*" Or strParts(5) = "?") Then
                    ' Daily requires month "*", day of week "*" or "?", and day of month "?", "*"
                    ' or a step such as "1/3". Otherwise, a month other than "*" with a "?",
                    ' "n#w" or "nL" day of week is monthly. Everything else is weekly.
                    Occurance = BS_OccuranceEnum.Daily


                ElseIf (strParts(5) = "?" Or strParts(5).Contains("#") Or strParts(5).EndsWith("L")) And strParts(4) <> "*" Then

                    ''It's a Monthly
                    Occurance = BS_OccuranceEnum.Monthly

                Else
                    'It's a weekly expression
                    Occurance = BS_OccuranceEnum.Weekly
                End If

                'if cron contains any particular hour then deal with that
                If strParts(1) <> "*" Then

                    ' Field 1 is the minute and field 2 the hour. A "*" minute leaves StartTime at
                    ' Date.MinValue and the repeat settings unset.
                    Dim intMin As Integer = 0
                    Dim intHR As Integer = 0
                    intMin = CInt(strParts(1))
                    'if interval is present then split the expression
                    If strParts(2).Contains("/") Then

                        ' A step such as "2/4" gives start hour 2 and an hourly repeat of 4. Val
                        ' reads only the leading digits, so a non-numeric step becomes 0.
                        strClockHandler = strParts(2).Split("/")
                        intHR = CInt(strClockHandler(0))
                        Me.RepeatTask = True
                        Me.RepeatIntervalClock = BS_IntervalClockEnum.Hour
                        Me.RepeatInterval = Val(strClockHandler(1))
                    Else

                        intHR = Val(strParts(2))
                    End If
                    ' The builders read back only the hour and minute. Today's date simply fills
                    ' the Date.
                    Me.StartTime = New Date(Now.Year, Now.Month, Now.Day, intHR, intMin, 0)
                End If

                If Me.Occurance = BS_OccuranceEnum.Daily Then
                    'if interval is present check that 
                    If strParts(3).Contains("/") Then

                        ' A day step such as "1/3" gives RepeatDays 3. A plain "?" or "*" means
                        ' every day.
                        strClockHandler = strParts(3).Split("/")
                        RepeatDays = Val(strClockHandler(1))
                    Else

                        RepeatDays = 1 'assuming if no days is specified then repeat after everyday
                    End If
                ElseIf Me.Occurance = BS_OccuranceEnum.Weekly Then

                    Dim strWkDay As String() = {}
                    Dim intStartindex As Integer = 0
                    ' Each three-letter name is replaced in place by its day number, so "MON,FRI"
                    ' becomes "1,5".
                    strWkDay = strParts(5).Split(",")

                    For Each strDay As String In strWkDay

                        strWkDay(intStartindex) = __ConvertWeekNameToNum(strDay)
                        intStartindex += 1
                    Next
                    Me.WeekDays = String.Join(",", strWkDay)

                ElseIf Me.Occurance = BS_OccuranceEnum.Monthly Then

                    ' The month field is kept as text, such as "1,4,7", and written back unchanged
                    ' when building.
                    Me.RepeatMonths = strParts(4)

                    If strParts(3) = "?" Then

                        If strParts(5).ToLower.Contains("l") Then

                            Me.WeekOfMonth = BS_IntervalWeekOfMonthEnum.Last
                            Me.DayOfWeek = strParts(5).Substring(0, 1)

                        Else

                            strClockHandler = strParts(5).Split("#")
                            Me.DayOfWeek = CInt(strClockHandler(0))
                            Me.WeekOfMonth = CInt(strClockHandler(1))

                        End If

                    Else

                        Me.WeekOfMonth = BS_IntervalWeekOfMonthEnum.Unspecified
                        ' A numbered day such as "15" is stored with no week of month, so monthly
                        ' builds write it back as the day of month. Text that is not a number
                        ' fails the conversion and throws.
                        Me.DayOfMonth = strParts(3)

                    End If

                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Build the cron expression from settings
        ''' </summary>
        Public Function BuildCronExpression() As String

            Dim strExpression As String = ""

            Try

                Select Case Me.Occurance

                    Case BS_OccuranceEnum.Daily

                        strExpression = __CreateDailyCron()

                    Case BS_OccuranceEnum.Weekly

                        strExpression = __CreateWeeklyCron()
                    Case BS_OccuranceEnum.Monthly

                        strExpression = __CreateMonthlyCron()

                End Select
            Catch ex As Exception
                Throw ex
            End Try
            Return strExpression
        End Function

        ''' <summary>
        ''' Initialize all the variables to a default value
        ''' </summary>
        Private Sub __Initialize()
            ' Enum members set to -1 mean "not set". A StartTime of Date.MinValue builds as hour
            ' 0, minute 0.
            With Me
                .DayOfWeek = BS_IntervalDayOfWeekEnum.Unspecified
                .Occurance = BS_OccuranceEnum.Unspecified
                .RepeatDays = 0
                .RepeatInterval = 0
                .RepeatIntervalClock = BS_IntervalClockEnum.Unspecified
                .RepeatMonths = ""
                .RepeatTask = False
                .RepeatWeek = 0
                .StartTime = Date.MinValue
                .WeekDays = ""
                .WeekOfMonth = BS_IntervalWeekOfMonthEnum.Unspecified
            End With

        End Sub

        ''' <summary>
        ''' Creates the daily cron expression based on the schedule settings
        ''' </summary>
        Private Function __CreateDailyCron() As String

            Dim strExpression As String = ""
            Try


                ' Example: StartTime 02:30, RepeatDays 3 and no repeat give "0 30 2 1/3 * ?".
                ' RepeatDays 1 with a 4-hour repeat gives "0 30 2/4 ? * *".
                Dim strSecond As String = "*" 'for the section of second
                Dim strMinute As String = "*" 'for the section of minute
                Dim strHour As String = "*" 'for the section of hour
                Dim strDayOfMonth As String = "?" 'for the section of DOM
                Dim strMonth As String = "*" 'for the section of month
                Dim strDayOfWeek As String = "*" 'for the section of DOW
                Dim strYear As String = "*" 'for the section of year
                Dim strHrCalc As String = ""
                Dim strMinCalc As String = ""

                strHrCalc = CStr(Me.StartTime.Hour)
                strMinCalc = CStr(Me.StartTime.Minute)
                strSecond = "0"

                ' The step counts from the 1st of each month. "1/3" runs on the 1st, 4th, 7th and
                ' so on, then starts again on the next 1st. Day of week becomes "?" because day of
                ' month now holds a value.
                If Me.RepeatDays > 1 Then

                    strDayOfMonth = "1/" & CStr(Me.RepeatDays)
                    strDayOfWeek = "?"

                End If

                If Me.RepeatTask Then

                    If Me.RepeatIntervalClock = BS_IntervalClockEnum.Hour Then

                        strHour = strHrCalc & "/" & CStr(Me.RepeatInterval)
                        strMinute = strMinCalc

                    End If

                Else

                    strHour = strHrCalc
                    strMinute = strMinCalc

                End If

                strExpression = __BuildCronExpression(strSecond, strMinute, strHour, strDayOfMonth, strMonth, strDayOfWeek, strYear)

            Catch ex As Exception
                Throw ex
            End Try
            Return strExpression
        End Function

        ''' <summary>
        ''' Creates the weekly cron expression based on the schedule settings
        ''' </summary>
        Private Function __CreateWeeklyCron() As String

            Dim strExpression As String = ""

            Try


                Dim strSecond As String = "*" 'for the section of second
                Dim strMinute As String = "*" 'for the section of minute
                Dim strHour As String = "*" 'for the section of hour
                Dim strDayOfMonth As String = "?" 'for the section of DOM
                Dim strMonth As String = "*" 'for the section of month
                Dim strDayOfWeek As String = "*" 'for the section of DOW
                Dim strYear As String = "*" 'for the section of year
                Dim strHrCalc As String = ""
                Dim strMinCalc As String = ""

                Dim strWeekDays() As String = {}
                strHrCalc = CStr(Me.StartTime.Hour)
                strMinCalc = CStr(Me.StartTime.Minute)
                ' Example: WeekDays "1,5" at 08:00 with no repeat gives "0 0 8 ? * MON,FRI". An
                ' empty WeekDays splits into one empty entry, and CInt rejects that with an
                ' exception.
                strWeekDays = Me.WeekDays.Split(",")

                If strWeekDays.Length > 0 Then

                    strDayOfMonth = "?"
                    strDayOfWeek = ""

                    For Each strDay As String In strWeekDays

                        strDayOfWeek &= __ConvertWeekNumToName(CInt(strDay)) & ","

                    Next

                    strDayOfWeek = strDayOfWeek.TrimEnd(",")
                    strSecond = "0"

                    If Me.RepeatTask Then

                        If Me.RepeatIntervalClock = BS_IntervalClockEnum.Hour Then

                            strHour = strHrCalc & "/" & CStr(Me.RepeatInterval)
                            strMinute = strMinCalc

                        End If

                    Else

                        strHour = strHrCalc
                        strMinute = strMinCalc

                    End If

                    strExpression = __BuildCronExpression(strSecond, strMinute, strHour, strDayOfMonth, strMonth, strDayOfWeek, strYear)

                Else

                    Return ""

                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return strExpression
        End Function

        ''' <summary>
        ''' Creates the montly cron expression based on the schedule settings
        ''' </summary>
        Private Function __CreateMonthlyCron() As String

            Dim strExpression As String = ""
            Try


                Dim strSecond As String = "*" 'for the section of second
                Dim strMinute As String = "*" 'for the section of minute
                Dim strHour As String = "*" 'for the section of hour
                Dim strDayOfMonth As String = "?" 'for the section of DOM
                Dim strMonth As String = "*" 'for the section of month
                Dim strDayOfWeek As String = "*" 'for the section of DOW
                Dim strYear As String = "*" 'for the section of year
                Dim strHrCalc As String = ""
                Dim strMinCalc As String = ""

                Dim strMonths() As String = {}
                strHrCalc = CStr(Me.StartTime.Hour)
                strMinCalc = CStr(Me.StartTime.Minute)
                ' Example: RepeatMonths "1,4,7", DayOfMonth 15 and 03:00 give "0 0 3 15 1,4,7 ?".
                ' An empty RepeatMonths leaves the month text empty, which __BuildCronExpression
                ' writes as "*".
                strMonths = Me.RepeatMonths.Split(",")

                If strMonths.Length > 0 Then

                    strDayOfWeek = "?"
                    strMonth = ""

                    For Each strMonth1 As String In strMonths

                        strMonth &= strMonth1 & ","

                    Next

                    strMonth = strMonth.TrimEnd(",")
                    strSecond = "0"

                    If Me.RepeatTask Then

                        If Me.RepeatIntervalClock = BS_IntervalClockEnum.Hour Then

                            strHour = strHrCalc & "/" & CStr(Me.RepeatInterval)
                            strMinute = strMinCalc

                        End If

                    Else

                        strHour = strHrCalc
                        strMinute = strMinCalc

                    End If

                    If Me.WeekOfMonth = BS_IntervalWeekOfMonthEnum.Unspecified Then

                        strDayOfMonth = Me.DayOfMonth
                        strDayOfWeek = "?"

                    Else

                        strDayOfMonth = "?"
                        ' The day number comes first, then the week suffix. Tuesday in the last
                        ' week gives "2L", and Friday in the first week gives "5#1".
                        strDayOfWeek = CInt(Me.DayOfWeek)

                        Select Case Me.WeekOfMonth

                            Case Is = BS_IntervalWeekOfMonthEnum.First
                                strDayOfWeek &= "#1"

                            Case Is = BS_IntervalWeekOfMonthEnum.Second
                                strDayOfWeek &= "#2"

                            Case Is = BS_IntervalWeekOfMonthEnum.Third
                                strDayOfWeek &= "#3"

                            Case Is = BS_IntervalWeekOfMonthEnum.Fourth
                                strDayOfWeek &= "#4"

                            Case Is = BS_IntervalWeekOfMonthEnum.Last
                                strDayOfWeek &= "L"

                        End Select

                    End If

                    strExpression = __BuildCronExpression(strSecond, strMinute, strHour, strDayOfMonth, strMonth, strDayOfWeek, strYear)

                Else

                    Return ""

                End If

            Catch ex As Exception
                Throw ex
            End Try
            Return strExpression
        End Function

        ''' <summary>
        ''' Converts WeekNumber to a WeekName
        ''' </summary>
        ''' <param name="WeekNum">A week number</param>
        Private Function __ConvertWeekNumToName(ByVal WeekNum As BS_IntervalDayOfWeekEnum) As String

            Dim strWeekName As String = ""
            ' Numbers outside 0 to 6 match no case and give an empty name.
            Select Case WeekNum
                Case Is = BS_IntervalDayOfWeekEnum.Monday : strWeekName = "MON"
                Case Is = BS_IntervalDayOfWeekEnum.Tuesday : strWeekName = "TUE"
                Case Is = BS_IntervalDayOfWeekEnum.Wedenesday : strWeekName = "WED"
                Case Is = BS_IntervalDayOfWeekEnum.Thursday : strWeekName = "THU"
                Case Is = BS_IntervalDayOfWeekEnum.Friday : strWeekName = "FRI"
                Case Is = BS_IntervalDayOfWeekEnum.Saturday : strWeekName = "SAT"
                Case Is = BS_IntervalDayOfWeekEnum.Sunday : strWeekName = "SUN"
            End Select

            Return strWeekName
        End Function

        ''' <summary>
        ''' Converts week name to corresponding id
        ''' </summary>
        ''' <param name="WeekName">A weekname conforming to 3 letter format</param>
        Private Function __ConvertWeekNameToNum(ByVal WeekName As String) As BS_IntervalDayOfWeekEnum

            ' Matching is exact and case-sensitive. Any other text, including "mon", returns 0,
            ' which is Sunday.
            Select Case WeekName

                Case Is = "MON" : Return BS_IntervalDayOfWeekEnum.Monday
                Case Is = "TUE" : Return BS_IntervalDayOfWeekEnum.Tuesday
                Case Is = "WED" : Return BS_IntervalDayOfWeekEnum.Wedenesday
                Case Is = "THU" : Return BS_IntervalDayOfWeekEnum.Thursday
                Case Is = "FRI" : Return BS_IntervalDayOfWeekEnum.Friday
                Case Is = "SAT" : Return BS_IntervalDayOfWeekEnum.Saturday
                Case Is = "SUN" : Return BS_IntervalDayOfWeekEnum.Sunday
                Case Else
                    Return 0
            End Select

        End Function

        ''' <summary>
        ''' Constructs cron expression from the parameters provided
        ''' </summary>
        Private Function __BuildCronExpression(ByVal Second As String, ByVal Minute As String, ByVal Hour As String,
                                       ByVal DOM As String, ByVal Month As String, ByVal DOW As String, Optional ByVal Year As String = "*") As String

            ' Blank parts become "*". The result has six fields, with seconds first.
            If Trim(Second) = "" Then : Second = "*" : End If
            If Trim(Minute) = "" Then : Minute = "*" : End If
            If Trim(Hour) = "" Then : Hour = "*" : End If
            If Trim(DOM) = "" Then : DOM = "*" : End If
            If Trim(Month) = "" Then : Month = "*" : End If
            If Trim(DOW) = "" Then : DOW = "*" : End If
            If Trim(Year) = "" Then : Year = "*" : End If

            Return Second & " " & Minute & " " & Hour & " " & DOM & " " & Month & " " & DOW
        End Function

    End Class

End Namespace
