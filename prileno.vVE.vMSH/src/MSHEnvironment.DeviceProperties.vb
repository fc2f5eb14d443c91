' Turns PowerShell objects that describe virtual hardware into typed models: hard disks, COM
' ports, SCSI adapters, floppy disks and drives, and DVD drives. Each function first reads the
' identifying properties into locals through the Set…FromPSPropertyInfo helpers, which fill their
' second argument. It then builds the model only if those identifiers are present, and copies the
' optional properties onto the new instance. When the identifiers are missing, the function
' returns Nothing, so callers must check the result. The floppy drive function reuses the floppy
' disk function to attach a disk, either from a nested object or from a disk object passed in
' separately.
Imports System.IO
Imports System.Management.Automation
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports prileno.vCC.API.Connectors
Imports prileno.vCC.API.Enumerations
Imports prileno.vCC.API.Objects
Imports prileno.vVE
Imports prileno.vVE.Common
Imports prileno.vVE.DataAccess
Imports prileno.Win.Common
Imports prileno.Win.Common.WMI.Win32.Classes

Partial Public Class MSHEnvironment
    Inherits VEConnector

#Region " Private "

#Region " Environmental Setup "


#End Region

#Region " Collecting "

#Region " Virtual Hard Disks "

    ''' <summary>
    ''' Builds a disk only when Name and ID are non-empty and ObjectType equals "VirtualHardDisk",
    ''' ignoring case. Any other object type, such as a DVD image, yields Nothing instead of a
    ''' partly filled disk.
    ''' </summary>
    Private Shared Function SetVirtualHardDiskProperties(ByVal diskPSObject As PSObject) As MSHVirtualHardDisk

        Dim disk As MSHVirtualHardDisk = Nothing

        With diskPSObject.Properties
            Dim diskName As String = Nothing
            Dim diskId As String = Nothing
            Dim diskType As String = Nothing

            SetStringFromPSPropertyInfo(.Item("Name"), diskName)
            SetGuidStringFromPSPropertyInfo(.Item("ID"), diskId)
            SetStringFromPSPropertyInfo(.Item("ObjectType"), diskType)

            If Not String.IsNullOrEmpty(diskName) AndAlso Not String.IsNullOrEmpty(diskId) AndAlso _
                String.Equals(diskType, "VirtualHardDisk", StringComparison.InvariantCultureIgnoreCase) Then
                ' Optional properties are read only after construction because they are written
                ' straight into the new instance's members. A property that is absent or fails
                ' conversion presumably leaves that member at its default.
                disk = New MSHVirtualHardDisk(diskName, diskId)

                SetStringFromPSPropertyInfo(.Item("Classification"), disk.Classification)
                SetStringFromPSPropertyInfo(.Item("Description"), disk.Description)
                SetStringFromPSPropertyInfo(.Item("Directory"), disk.Directory)
                SetBooleanFromPSPropertyInfo(.Item("Enabled"), disk.Enabled)
                SetGuidStringFromPSPropertyInfo(.Item("HostId"), disk.HostId)
                SetStringFromPSPropertyInfo(.Item("HostName"), disk.HostName)
                SetStringFromPSPropertyInfo(.Item("HostType"), disk.HostType)
                SetStringFromPSPropertyInfo(.Item("HostVolume"), disk.HostVolume)
                SetGuidStringFromPSPropertyInfo(.Item("HostVolumeId"), disk.HostVolumeId)
                SetGuidStringFromPSPropertyInfo(.Item("LibraryShareId"), disk.LibraryShareId)
                SetULongFromPSPropertyInfo(.Item("MaximumSize"), disk.MaximumSize)
                SetBooleanFromPSPropertyInfo(.Item("SANCopyCapable"), disk.SANCopyCapable)
                SetStringFromPSPropertyInfo(.Item("SharePath"), disk.SharePath)
                SetULongFromPSPropertyInfo(.Item("Size"), disk.Size)
                SetStringFromPSPropertyInfo(.Item("State"), disk.State)
                SetStringFromPSPropertyInfo(.Item("VHDFormatType"), disk.VHDFormatType)
                SetStringFromPSPropertyInfo(.Item("VHDType"), disk.VHDType)
                SetStringFromPSPropertyInfo(.Item("VirtualizationPlatform"), disk.VirtualizationPlatform)

                ' For disks stored on a library server, the share name is the first path segment
                ' after the host's UNC root. For example, HostName "lib01" and SharePath
                ' "\\lib01\Library\VHDs\a.vhd" give the prefix "\\lib01\", the relative path
                ' "Library\VHDs\a.vhd" and LibraryShareName "Library".
                If (String.Equals(disk.HostType, "LibraryServer", StringComparison.InvariantCultureIgnoreCase)) _
                    AndAlso (Not String.IsNullOrEmpty(disk.SharePath)) Then
                    Dim uncBaseString As String = String.Format("\\{0}\", disk.HostName)
                    ' The prefix must match the stored HostName text exactly, apart from case. If
                    ' SharePath names the host differently, for instance by a fully qualified
                    ' name, LibraryShareName stays unset.
                    If disk.SharePath.StartsWith(uncBaseString, StringComparison.CurrentCultureIgnoreCase) Then
                        Dim relativePath As String = disk.SharePath.Remove(0, uncBaseString.Length)
                        Dim pathParts() As String = relativePath.Split("\"c)
                        ' Split returns at least one element, so a SharePath that is only the UNC
                        ' root sets LibraryShareName to an empty string.
                        If pathParts.Length > 0 Then
                            disk.LibraryShareName = pathParts(0)
                        End If
                    End If
                End If

            End If
        End With

        Return disk

    End Function

#End Region

#Region " Virtual COM Port "

    ''' <summary>
    ''' A port is built only when it has a name, an ID and a PortNumber that converts to a Byte; if
    ''' any is missing, the result is Nothing. The port number goes to the constructor, while the
    ''' other settings are filled in afterwards.
    ''' </summary>
    Private Shared Function SetVirtualCOMPortProperties(ByVal comPortPSObject As PSObject) As MSHVirtualCOMPort

        Dim comPort As MSHVirtualCOMPort = Nothing

        With comPortPSObject.Properties
            Dim comPortName As String = Nothing
            Dim comPortId As String = Nothing
            ' Nullable, so that a missing or unconvertible PortNumber can be told apart from port
            ' 0 in the HasValue check below.
            Dim comPortNumber As Byte? = Nothing

            SetStringFromPSPropertyInfo(.Item("Name"), comPortName)
            SetGuidStringFromPSPropertyInfo(.Item("ID"), comPortId)
            SetNullableByteFromPSPropertyInfo(.Item("PortNumber"), comPortNumber)

            If Not String.IsNullOrEmpty(comPortName) AndAlso Not String.IsNullOrEmpty(comPortId) AndAlso _
                (comPortNumber.HasValue) Then

                comPort = New MSHVirtualCOMPort(comPortName, comPortId, comPortNumber.Value)
                SetStringFromPSPropertyInfo(.Item("Connection"), comPort.Connection)
                SetNullableByteFromPSPropertyInfo(.Item("HostPort"), comPort.HostPort)
                SetStringFromPSPropertyInfo(.Item("NamedPipe"), comPort.NamedPipe)
                SetStringFromPSPropertyInfo(.Item("TextFile"), comPort.TextFile)
                SetNullableByteFromPSPropertyInfo(.Item("VMHostCOMPort"), comPort.VMHostCOMPort)
                SetNullableBooleanFromPSPropertyInfo(.Item("WaitForModem"), comPort.WaitForModem)

            End If
        End With

        Return comPort

    End Function

#End Region

#Region " Virtual SCSI Adapter "

    ''' <summary>
    ''' The ID is the only required property here. An adapter without a Name is still built, so Name
    ''' may stay empty on the result.
    ''' </summary>
    Private Shared Function SetVirtualSCSIAdapterProperties(ByVal scsiAdapterPSObject As PSObject) As MSHVirtualScsiAdapter

        Dim scsiAdapter As MSHVirtualScsiAdapter = Nothing

        With scsiAdapterPSObject.Properties
            Dim scsiAdapterID As String = Nothing
            SetGuidStringFromPSPropertyInfo(.Item("ID"), scsiAdapterID)

            If Not String.IsNullOrEmpty(scsiAdapterID) Then
                scsiAdapter = New MSHVirtualScsiAdapter(scsiAdapterID)

                SetNullableByteFromPSPropertyInfo(.Item("AdapterID"), scsiAdapter.AdapterID)
                SetNullableByteFromPSPropertyInfo(.Item("Bus"), scsiAdapter.Bus)
                SetStringFromPSPropertyInfo(.Item("Description"), scsiAdapter.Description)
                SetStringFromPSPropertyInfo(.Item("Name"), scsiAdapter.Name)
                SetStringFromPSPropertyInfo(.Item("SCSIControllerType"), scsiAdapter.SCSIControllerType)
                SetNullableBooleanFromPSPropertyInfo(.Item("Shared"), scsiAdapter.Shared)

            End If
        End With

        Return scsiAdapter

    End Function

#End Region

#Region " Virtual Floppy Disk "

    ''' <summary>
    ''' Needs both a non-empty ID and a non-empty Name. The Name is also the key that
    ''' SetVirtualFloppyDriveProperties uses to match a separately supplied disk to its drive.
    ''' </summary>
    Private Shared Function SetVirtualFloppyDiskProperties(ByVal floppyDiskPSObject As PSObject) As MSHVirtualFloppyDisk

        Dim floppyDisk As MSHVirtualFloppyDisk = Nothing

        With floppyDiskPSObject.Properties
            Dim floppyDiskName As String = Nothing
            Dim floppyDiskId As String = Nothing
            SetStringFromPSPropertyInfo(.Item("Name"), floppyDiskName)
            SetGuidStringFromPSPropertyInfo(.Item("ID"), floppyDiskId)

            If Not String.IsNullOrEmpty(floppyDiskId) AndAlso Not String.IsNullOrEmpty(floppyDiskName) Then
                floppyDisk = New MSHVirtualFloppyDisk(floppyDiskName, floppyDiskId)

                SetStringFromPSPropertyInfo(.Item("Directory"), floppyDisk.Directory)
                SetGuidStringFromPSPropertyInfo(.Item("HostId"), floppyDisk.HostId)
                SetStringFromPSPropertyInfo(.Item("HostName"), floppyDisk.HostName)
                SetStringFromPSPropertyInfo(.Item("HostType"), floppyDisk.HostType)
                SetStringFromPSPropertyInfo(.Item("SharePath"), floppyDisk.SharePath)
                SetNullableLongFromPSPropertyInfo(.Item("Size"), floppyDisk.Size)
                SetStringFromPSPropertyInfo(.Item("State"), floppyDisk.State)

            End If
        End With

        Return floppyDisk

    End Function

#End Region

#Region " Virtual Floppy Drive "

    ''' <summary>
    ''' The drive's VirtualFloppyDisk property may hold a full object or only the disk's name. For a
    ''' name, the disk is built from floppyDiskPSObject, which may be Nothing, and is attached only
    ''' if its name matches.
    ''' </summary>
    Private Shared Function SetVirtualFloppyDriveProperties(ByVal floppyDrivePSObject As PSObject, ByVal floppyDiskPSObject As PSObject) As MSHVirtualFloppyDrive

        Dim floppyDrive As MSHVirtualFloppyDrive = Nothing

        With floppyDrivePSObject.Properties
            Dim floppyDriveId As String = Nothing
            SetGuidStringFromPSPropertyInfo(.Item("ID"), floppyDriveId)

            ' The ID decides only whether a drive is built; unlike the other devices, it is not
            ' passed to the constructor.
            If Not String.IsNullOrEmpty(floppyDriveId) Then
                floppyDrive = New MSHVirtualFloppyDrive()

                SetStringFromPSPropertyInfo(.Item("Connection"), floppyDrive.Connection)
                SetStringFromPSPropertyInfo(.Item("Description"), floppyDrive.Description)
                SetStringFromPSPropertyInfo(.Item("Name"), floppyDrive.Name)

                ' Properties.Item returns Nothing for a property the object lacks, so this guard
                ' prevents reading Value from a missing member.
                If (.Item("VirtualFloppyDisk") IsNot Nothing) Then
                    If TypeOf (.Item("VirtualFloppyDisk").Value) Is PSObject Then
                        Dim floppyDiskMemberPSObject As PSObject = CType(.Item("VirtualFloppyDisk").Value, PSObject)
                        ' A nested disk object that lacks a name or ID yields Nothing, which
                        ' leaves the drive without a disk.
                        floppyDrive.VirtualFloppyDisk = SetVirtualFloppyDiskProperties(floppyDiskMemberPSObject)
                    ElseIf (TypeOf (.Item("VirtualFloppyDisk").Value) Is String) AndAlso (floppyDiskPSObject IsNot Nothing) Then
                        Dim floppyDiskName As String = (.Item("VirtualFloppyDisk").Value.ToString())
                        Dim floppyDisk As MSHVirtualFloppyDisk = SetVirtualFloppyDiskProperties(floppyDiskPSObject)
                        ' The comparison is ordinal and case-sensitive. A name that differs only
                        ' in case, or a supplied disk that fails its own checks, leaves
                        ' VirtualFloppyDisk unset.
                        If (floppyDisk IsNot Nothing) AndAlso String.Equals(floppyDiskName, floppyDisk.Name) Then
                            floppyDrive.VirtualFloppyDisk = floppyDisk
                        End If
                    End If
                End If

            End If
        End With

        Return floppyDrive

    End Function

#End Region

#Region " Virtual DVD Drive "

    ''' <summary>
    ''' Only the ID is required. Bus and Lun are nullable bytes, so a missing value stays Nothing
    ''' instead of reading as bus 0 or LUN 0.
    ''' </summary>
    Private Shared Function SetVirtualDVDDriveProperties(ByVal dvdDrivePSObject As PSObject) As MSHVirtualDVDDrive

        Dim dvdDrive As MSHVirtualDVDDrive = Nothing

        With dvdDrivePSObject.Properties
            Dim dvdDriveId As String = Nothing
            SetGuidStringFromPSPropertyInfo(.Item("ID"), dvdDriveId)

            If Not String.IsNullOrEmpty(dvdDriveId) Then
                dvdDrive = New MSHVirtualDVDDrive(dvdDriveId)

                SetNullableByteFromPSPropertyInfo(.Item("Bus"), dvdDrive.Bus)
                SetStringFromPSPropertyInfo(.Item("BusType"), dvdDrive.BusType)
                SetStringFromPSPropertyInfo(.Item("Connection"), dvdDrive.Connection)
                SetStringFromPSPropertyInfo(.Item("Description"), dvdDrive.Description)
                SetStringFromPSPropertyInfo(.Item("HostDrive"), dvdDrive.HostDrive)
                SetStringFromPSPropertyInfo(.Item("ISO"), dvdDrive.ISO)
                SetGuidStringFromPSPropertyInfo(.Item("ISOId"), dvdDrive.ISOId)
                SetNullableBooleanFromPSPropertyInfo(.Item("ISOLinked"), dvdDrive.ISOLinked)
                SetNullableByteFromPSPropertyInfo(.Item("Lun"), dvdDrive.Lun)
                SetStringFromPSPropertyInfo(.Item("Name"), dvdDrive.Name)

            End If
        End With

        Return dvdDrive

    End Function

#End Region

#End Region

#End Region

End Class
