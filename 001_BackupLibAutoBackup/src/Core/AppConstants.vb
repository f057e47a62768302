Namespace Core
''' <summary>
''' Values shared by the registration, the configuration and the scheduler. The proxy table stores
''' Synapse_BooleanEnum values as their numbers in text.
''' </summary>
Public NotInheritable Class AppConstants

    Public Enum Synapse_BooleanEnum
        Unspecified = -1
        No = 0
        Yes = 1
        [FALSE] = No
        [TRUE] = Yes
    End Enum

    Public Enum Synapse_TriStateEnum
        Unspecified = -1
        No = 0
        Yes = 1
        Err = 2
    End Enum

    Public Enum Synapse_RegActionEnum
        Unspecified = -1
        FetchBySerialKey = 1
        Register = 2
    End Enum

    ''' <summary>
    ''' The licence server also answers 104 to 107, which the registration dialog handles by
    ''' number, so the named codes stay below them.
    ''' </summary>
    Public Enum Synapse_RegErrorCodeEnums
        Unspecified = -1
        RegSuccess = 101
        RegSuccessDomainUpdated = 102
        Am_Expited = 103
    End Enum

    ''' <summary>
    ''' The action posted to the licence server.
    ''' </summary>
    Public NotInheritable Class Register_Actions
        Public Const FETCH_BY_SERIAL_KEY As String = "fetch_by_serial_key"
        Public Const REGISTER As String = "register"
    End Class

End Class
End Namespace
