Imports BackupLib.AutoBackup.Scheduler
Imports BackupLib.AutoBackup.Scheduler.BackupSchedule

Public Class SchedulerTests

    ''' <summary>
    ''' Each case must round-trip: parsing then building returns the exact text, so day names, 1/3,
    ''' 8/4, 2#2 and 5L are written back in the same form.
    ''' </summary>
    <Theory>
    <InlineData("0 30 2 1/3 * ?", BS_OccuranceEnum.Daily)>
    <InlineData("0 0 8 ? * MON,FRI", BS_OccuranceEnum.Weekly)>
    <InlineData("0 0 8/4 ? * MON,FRI", BS_OccuranceEnum.Weekly)>
    <InlineData("0 0 3 15 1,4,7 ?", BS_OccuranceEnum.Monthly)>
    <InlineData("0 0 3 ? 1,7 2#2", BS_OccuranceEnum.Monthly)>
    <InlineData("0 0 3 ? 6 5L", BS_OccuranceEnum.Monthly)>
    Public Sub BackupSchedule_ParsesAndBuildsTheSameExpression(strExpression As String, enmOccurance As BS_OccuranceEnum)
        Dim objSchedule As New BackupSchedule(strExpression)
        Assert.Equal(enmOccurance, objSchedule.Occurance)
        Assert.Equal(strExpression, objSchedule.BuildCronExpression())
    End Sub

    <Fact>
    Public Sub BackupSchedule_ReadsEachScheduleIntoItsSettings()
        Dim objSchedule As New BackupSchedule()
        Assert.Equal("", objSchedule.BuildCronExpression())

        ' An hour field of 2/4 is read as a task repeating every 4 hours from 2:30, and ? with *
        ' as a daily schedule every 1 day.
        objSchedule.ParseCronExpression("0 30 2/4 ? * *")
        Assert.Equal(BS_OccuranceEnum.Daily, objSchedule.Occurance)
        Assert.Equal(1, objSchedule.RepeatDays)
        Assert.True(objSchedule.RepeatTask)
        Assert.Equal(4, objSchedule.RepeatInterval)
        Assert.Equal(2, objSchedule.StartTime.Hour)
        Assert.Equal(30, objSchedule.StartTime.Minute)

        objSchedule.ParseCronExpression("0 0 8 ? * MON,FRI")
        ' Weekday names become numbers with MON as 1 and FRI as 5; a plain hour leaves RepeatTask
        ' False.
        Assert.Equal("1,5", objSchedule.WeekDays)
        Assert.False(objSchedule.RepeatTask)

        objSchedule.ParseCronExpression("0 0 3 ? 1,7 2#2")
        ' In 2#2 the number before # is read as Tuesday and the one after as the second week.
        Assert.Equal(BS_IntervalDayOfWeekEnum.Tuesday, objSchedule.DayOfWeek)
        Assert.Equal(BS_IntervalWeekOfMonthEnum.Second, objSchedule.WeekOfMonth)
        Assert.Equal("1,7", objSchedule.RepeatMonths)

        ' Fewer than six fields throws, and so does building a Weekly schedule with no week days.
        Assert.ThrowsAny(Of Exception)(Function() objSchedule.ParseCronExpression("0 0 3"))
        objSchedule = New BackupSchedule() With {.Occurance = BS_OccuranceEnum.Weekly, .WeekDays = ""}
        Assert.ThrowsAny(Of Exception)(Function() objSchedule.BuildCronExpression())
    End Sub

End Class
