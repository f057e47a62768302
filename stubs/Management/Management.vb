' Stand-in for System.Management (WMI) where Windows is missing: the classes and properties the project reads, answered from this machine.
Imports System.IO
Imports System.Net.NetworkInformation
Imports Mono.Unix.Native

Namespace Global.System.Management

    ''' <summary>
    ''' WMI's error for an unknown class, instance or property.
    ''' </summary>
    Public Class ManagementException
        Inherits SystemException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

    Public Class PropertyData

        Private ReadOnly __objValue As Object

        Friend Sub New(ByVal value As Object)
            __objValue = value
        End Sub

        Public ReadOnly Property Value As Object
            Get
                Return __objValue
            End Get
        End Property

    End Class

    Public Class PropertyDataCollection

        Private ReadOnly __dctValues As Dictionary(Of String, Object)

        Friend Sub New(ByVal values As Dictionary(Of String, Object))
            __dctValues = values
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyData
            Get
                If Not __dctValues.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
                Return New PropertyData(__dctValues(propertyName))
            End Get
        End Property

    End Class

    Public Class ManagementObject

        Private ReadOnly __strPath As String
        Private __objProperties As PropertyDataCollection

        ''' <summary>
        ''' The instance a path such as Win32_LogicalDisk.DeviceID="C:" names, bound by Get or on first use.
        ''' </summary>
        Public Sub New(ByVal path As String)
            __strPath = path
        End Sub

        Friend Sub New(ByVal values As Dictionary(Of String, Object))
            __objProperties = New PropertyDataCollection(values)
        End Sub

        ''' <summary>
        ''' Binds to the instance of the path's class whose key property has the path's value.
        ''' </summary>
        Public Sub [Get]()
            If __strPath Is Nothing Then Return
            Dim intDot As Integer = __strPath.IndexOf("."c)
            Dim intEquals As Integer = __strPath.IndexOf("="c)
            ' Only the Class.Key="value" form is parsed; a path with a namespace prefix or several
            ' keys fails here, while WMI accepts it.
            If intDot < 1 OrElse intEquals < intDot Then Throw New ManagementException("Invalid object path")

            Dim strKey As String = __strPath.Substring(intDot + 1, intEquals - intDot - 1).Trim()
            Dim strValue As String = __strPath.Substring(intEquals + 1).Trim().Trim(""""c)
            For Each dctInstance As Dictionary(Of String, Object) In WmiProvider.Instances(__strPath.Substring(0, intDot))
                If dctInstance.ContainsKey(strKey) AndAlso String.Equals(CStr(dctInstance(strKey)), strValue, StringComparison.OrdinalIgnoreCase) Then
                    __objProperties = New PropertyDataCollection(dctInstance)
                    Return
                End If
            Next
            Throw New ManagementException("Not found")
        End Sub

        Public ReadOnly Property Properties As PropertyDataCollection
            Get
                If __objProperties Is Nothing Then [Get]()
                Return __objProperties
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return Properties(propertyName).Value
            End Get
        End Property

    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly __lstObjects As New List(Of ManagementObject)

        Friend Sub New(ByVal instances As List(Of Dictionary(Of String, Object)))
            For Each dctInstance As Dictionary(Of String, Object) In instances
                __lstObjects.Add(New ManagementObject(dctInstance))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return __lstObjects.GetEnumerator()
        End Function

    End Class

    Public Class ManagementClass

        Private ReadOnly __strClassName As String

        Public Sub New(ByVal path As String)
            __strClassName = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Return New ManagementObjectCollection(WmiProvider.Instances(__strClassName))
        End Function

    End Class

    ''' <summary>
    ''' Reads the instances of each WMI class the project asks for from this machine: /proc/cpuinfo,
    ''' /sys/class/net, /sys/class/dmi/id and the file systems' ids.
    ''' </summary>
    Friend Module WmiProvider

        ' The CPUID leaf 1 EDX feature bits, 0 to 31, by the names /proc/cpuinfo gives them.
        Private ReadOnly __arrEdxFlags() As String = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
                                                      "pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}

        Friend Function Instances(ByVal className As String) As List(Of Dictionary(Of String, Object))
            ' Only these five classes exist, each with just the properties set below, so any other
            ' property read throws "Not found" where WMI would return it.
            Select Case className.ToLowerInvariant()
                Case "win32_processor"
                    Return __Processors()
                Case "win32_networkadapterconfiguration"
                    Return __NetworkAdapters()
                Case "win32_baseboard"
                    Return New List(Of Dictionary(Of String, Object)) From {__Instance("SerialNumber", __ReadFile("/sys/class/dmi/id/board_serial"))}
                Case "win32_bios"
                    Return New List(Of Dictionary(Of String, Object)) From {__Instance("SerialNumber", __ReadFile("/sys/class/dmi/id/product_serial"))}
                Case "win32_logicaldisk"
                    Return __LogicalDisks()
                Case Else
                    Throw New ManagementException("Invalid class")
            End Select
        End Function

        ''' <summary>
        ''' One instance per physical processor in /proc/cpuinfo.
        ''' </summary>
        Private Function __Processors() As List(Of Dictionary(Of String, Object))
            Dim lstProcessors As New List(Of Dictionary(Of String, Object))
            Dim lstSockets As New List(Of String)
            For Each strBlock As String In File.ReadAllText("/proc/cpuinfo").Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim dctInfo As New Dictionary(Of String, String)
                For Each strLine As String In strBlock.Split(vbLf(0))
                    Dim intColon As Integer = strLine.IndexOf(":"c)
                    If intColon > 0 Then dctInfo(strLine.Substring(0, intColon).Trim()) = strLine.Substring(intColon + 1).Trim()
                Next
                Dim strSocket As String = __Field(dctInfo, "physical id")
                If Not dctInfo.ContainsKey("processor") OrElse lstSockets.Contains(strSocket) Then Continue For
                lstSockets.Add(strSocket)

                Dim strMaxFreq As String = __ReadFile($"/sys/devices/system/cpu/cpu{dctInfo("processor")}/cpufreq/cpuinfo_max_freq")
                Dim dblMHz As Double = 0
                ' cpufreq gives kHz, so 3400000 becomes 3400 MHz; without it the present "cpu MHz"
                ' is used, which may be below the maximum.
                If strMaxFreq IsNot Nothing Then
                    dblMHz = Val(strMaxFreq) / 1000
                Else
                    Double.TryParse(__Field(dctInfo, "cpu MHz"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dblMHz)
                End If
                lstProcessors.Add(__Instance("DeviceID", $"CPU{lstProcessors.Count}", "ProcessorId", __ProcessorId(dctInfo), "Name", __Field(dctInfo, "model name"),
                                             "Manufacturer", __Field(dctInfo, "vendor_id"), "MaxClockSpeed", CUInt(Math.Round(dblMHz))))
            Next
            Return lstProcessors
        End Function

        ''' <summary>
        ''' CPUID leaf 1 as Windows gives it, the feature bits (EDX) then the signature (EAX), built
        ''' from the flags, family, model and stepping the kernel reports; "" where it reports none.
        ''' </summary>
        Private Function __ProcessorId(ByVal dctInfo As Dictionary(Of String, String)) As String
            For Each strField As String In {"flags", "cpu family", "model", "stepping"}
                If Not dctInfo.ContainsKey(strField) Then Return ""
            Next
            Dim lstFlags As New List(Of String)(dctInfo("flags").Split(" "c))
            Dim lngEdx As Long = 0
            ' Bits the kernel hides or names differently stay 0, so this can differ from what
            ' CPUID itself returns.
            For intBit As Integer = 0 To 31
                If __arrEdxFlags(intBit) <> "" AndAlso lstFlags.Contains(__arrEdxFlags(intBit)) Then lngEdx = lngEdx Or (1L << intBit)
            Next

            Dim lngFamily As Long = CLng(dctInfo("cpu family"))
            Dim lngModel As Long = CLng(dctInfo("model"))
            ' Family 6, model 158, stepping 10 gives 0x60A, then model 158 splits into 9 << 16 and
            ' 14 << 4, making EAX 000906EA.
            Dim lngEax As Long = Math.Min(lngFamily, 15) << 8 Or CLng(dctInfo("stepping"))
            If lngFamily >= 15 Then lngEax = lngEax Or (lngFamily - 15) << 20
            If lngFamily = 6 OrElse lngFamily >= 15 Then
                lngEax = lngEax Or (lngModel >> 4) << 16 Or (lngModel And 15) << 4
            Else
                lngEax = lngEax Or lngModel << 4
            End If
            Return lngEdx.ToString("X8") & lngEax.ToString("X8")
        End Function

        ''' <summary>
        ''' One instance per network interface but the loopback, in interface index order as Windows
        ''' lists its adapters. IPEnabled: the interface has an IP address.
        ''' </summary>
        Private Function __NetworkAdapters() As List(Of Dictionary(Of String, Object))
            Dim lstAddressed As New List(Of String)
            For Each objInterface As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If objInterface.GetIPProperties().UnicastAddresses.Count > 0 Then lstAddressed.Add(objInterface.Name)
            Next

            Dim lstAdapters As New List(Of Dictionary(Of String, Object))
            For Each strFolder As String In Directory.GetDirectories("/sys/class/net")
                ' 772 is ARPHRD_LOOPBACK.
                If __ReadFile(strFolder & "/type") = "772" Then Continue For
                Dim strName As String = Path.GetFileName(strFolder)
                Dim strMAC As String = __ReadFile(strFolder & "/address")
                If strMAC = "" Then strMAC = Nothing
                ' Index is the kernel's interface index, not the adapter index Windows assigns.
                lstAdapters.Add(__Instance("Index", CUInt(__ReadFile(strFolder & "/ifindex")), "MACAddress", strMAC?.ToUpperInvariant(), "IPEnabled", lstAddressed.Contains(strName)))
            Next
            lstAdapters.Sort(Function(a, b) CUInt(a("Index")).CompareTo(CUInt(b("Index"))))
            Return lstAdapters
        End Function

        ''' <summary>
        ''' One instance per logical drive Mono lists. DeviceID is the drive less its trailing "/", as
        ''' Windows' "C:\" is "C:", so the root is "". VolumeSerialNumber is the file system's id
        ''' (statvfs f_fsid) folded to the eight hex digits Windows gives.
        ''' </summary>
        Private Function __LogicalDisks() As List(Of Dictionary(Of String, Object))
            Dim lstDisks As New List(Of Dictionary(Of String, Object))
            For Each strDrive As String In Directory.GetLogicalDrives()
                Dim objStat As Statvfs
                If Syscall.statvfs(strDrive, objStat) <> 0 Then Continue For
                Dim ulngId As ULong = objStat.f_fsid
                ' The serial is the file system id with its two 32-bit halves XORed, not a serial
                ' stored on the volume.
                lstDisks.Add(__Instance("DeviceID", strDrive.TrimEnd("/"c), "VolumeSerialNumber", ((ulngId >> 32) Xor (ulngId And &HFFFFFFFFUL)).ToString("X8")))
            Next
            Return lstDisks
        End Function

        Private Function __Instance(ByVal ParamArray arrNamesAndValues() As Object) As Dictionary(Of String, Object)
            Dim dctInstance As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For intIndex As Integer = 0 To arrNamesAndValues.Length - 1 Step 2
                dctInstance(CStr(arrNamesAndValues(intIndex))) = arrNamesAndValues(intIndex + 1)
            Next
            Return dctInstance
        End Function

        Private Function __Field(ByVal dctInfo As Dictionary(Of String, String), ByVal strName As String) As String
            If dctInfo.ContainsKey(strName) Then Return dctInfo(strName)
            Return ""
        End Function

        ''' <summary>
        ''' The trimmed text of a file, or Nothing where it is missing or unreadable.
        ''' </summary>
        Private Function __ReadFile(ByVal strPath As String) As String
            Try
                Return File.ReadAllText(strPath).Trim()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Module

End Namespace
