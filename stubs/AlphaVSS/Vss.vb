' Stand-in for AlphaVSS's Alphaleonis.Win32.Vss: only what BackupSync calls. There is no shadow copy
' service here, so a snapshot is the live volume itself.
Imports System
Imports System.Collections.Generic

Namespace Alphaleonis.Win32.Vss

    Public Enum VssBackupType
        Full = 1
    End Enum

    Public Interface IVssAsync
        Inherits IDisposable
        Sub Wait()
    End Interface

    Public Interface IVssImplementation
        Function CreateVssBackupComponents() As IVssBackupComponents
    End Interface

    Public Interface IVssBackupComponents
        Inherits IDisposable
        Sub InitializeForBackup(ByVal xml As String)
        Sub SetBackupState(ByVal selectComponents As Boolean, ByVal backupBootableSystemState As Boolean, ByVal backupType As VssBackupType, ByVal partialFileSupport As Boolean)
        Function GatherWriterMetadata() As IVssAsync
        Function StartSnapshotSet() As Guid
        Function AddToSnapshotSet(ByVal volumeName As String, ByVal providerId As Guid) As Guid
        Function PrepareForBackup() As IVssAsync
        Function DoSnapshotSet() As IVssAsync
        Function GetSnapshotProperties(ByVal snapshotId As Guid) As VssSnapshotProperties
        Sub DeleteSnapshotSet(ByVal snapshotSetId As Guid, ByVal forceDelete As Boolean)
    End Interface

    Public Class VssSnapshotProperties
        ''' <summary>
        ''' The device path that stands for the volume root: the live volume's root without its
        ''' trailing separator ("C:" for C:\, "" for /), so root &amp; "\" &amp; rest reaches the live file.
        ''' </summary>
        Public Property SnapshotDeviceObject As String
        Public Property SnapshotSetId As Guid
        Public Property SnapshotId As Guid
    End Class

    Public NotInheritable Class VssUtils
        Public Shared Function LoadImplementation() As IVssImplementation
            ' AlphaVSS loads the platform's shadow copy implementation; this stub always returns
            ' the live-volume one, whose steps only record state.
            Return New LiveVolumeImplementation()
        End Function
    End Class

    Friend Class LiveVolumeImplementation
        Implements IVssImplementation
        Public Function CreateVssBackupComponents() As IVssBackupComponents Implements IVssImplementation.CreateVssBackupComponents
            Return New LiveVolumeBackupComponents()
        End Function
    End Class

    ''' <summary>
    ''' Each step completes at once.
    ''' </summary>
    Friend Class CompletedAsync
        Implements IVssAsync
        Public Sub Wait() Implements IVssAsync.Wait
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the snapshot sets and their volumes; taking the set makes its snapshots readable.
    ''' </summary>
    Friend Class LiveVolumeBackupComponents
        Implements IVssBackupComponents

        Private __guidSet As Guid = Guid.Empty
        Private __blnTaken As Boolean
        Private ReadOnly __dicSnapshots As New Dictionary(Of Guid, VssSnapshotProperties)

        Public Sub InitializeForBackup(xml As String) Implements IVssBackupComponents.InitializeForBackup
        End Sub

        ''' <summary>
        ''' In this stub every argument is ignored, and nothing is set up for writers or for the
        ''' backup type.
        ''' </summary>
        Public Sub SetBackupState(selectComponents As Boolean, backupBootableSystemState As Boolean, backupType As VssBackupType, partialFileSupport As Boolean) Implements IVssBackupComponents.SetBackupState
        End Sub

        Public Function GatherWriterMetadata() As IVssAsync Implements IVssBackupComponents.GatherWriterMetadata
            Return New CompletedAsync()
        End Function

        Public Function StartSnapshotSet() As Guid Implements IVssBackupComponents.StartSnapshotSet
            __guidSet = Guid.NewGuid()
            __blnTaken = False
            Return __guidSet
        End Function

        Public Function AddToSnapshotSet(volumeName As String, providerId As Guid) As Guid Implements IVssBackupComponents.AddToSnapshotSet
            If __guidSet = Guid.Empty Then Throw New InvalidOperationException("No snapshot set has been started.")
            If Not IO.Directory.Exists(volumeName) Then Throw New ArgumentException("The volume " & volumeName & " does not exist.")
            ' The volume path with its trailing separators trimmed stands where real VSS gives a
            ' shadow copy device path, so backups read the live, still-changing files.
            Dim objSnapshot As New VssSnapshotProperties With {.SnapshotId = Guid.NewGuid(), .SnapshotSetId = __guidSet,
                                                               .SnapshotDeviceObject = volumeName.TrimEnd("\"c, "/"c)}
            __dicSnapshots.Add(objSnapshot.SnapshotId, objSnapshot)
            Return objSnapshot.SnapshotId
        End Function

        Public Function PrepareForBackup() As IVssAsync Implements IVssBackupComponents.PrepareForBackup
            Return New CompletedAsync()
        End Function

        Public Function DoSnapshotSet() As IVssAsync Implements IVssBackupComponents.DoSnapshotSet
            If __guidSet = Guid.Empty Then Throw New InvalidOperationException("No snapshot set has been started.")
            __blnTaken = True
            Return New CompletedAsync()
        End Function

        Public Function GetSnapshotProperties(snapshotId As Guid) As VssSnapshotProperties Implements IVssBackupComponents.GetSnapshotProperties
            If Not __blnTaken OrElse Not __dicSnapshots.ContainsKey(snapshotId) Then Throw New ArgumentException("The snapshot " & snapshotId.ToString() & " does not exist.")
            Return __dicSnapshots(snapshotId)
        End Function

        ''' <summary>
        ''' forceDelete is ignored and only this object's records are dropped; there is no shadow
        ''' copy on disk to delete.
        ''' </summary>
        Public Sub DeleteSnapshotSet(snapshotSetId As Guid, forceDelete As Boolean) Implements IVssBackupComponents.DeleteSnapshotSet
            Dim lstIds As New List(Of Guid)
            For Each objSnapshot As VssSnapshotProperties In __dicSnapshots.Values
                If objSnapshot.SnapshotSetId = snapshotSetId Then lstIds.Add(objSnapshot.SnapshotId)
            Next
            For Each guidId As Guid In lstIds
                __dicSnapshots.Remove(guidId)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            __dicSnapshots.Clear()
        End Sub
    End Class

End Namespace
