' Declares a Public class of String constants, each value spelling its own identifier exactly,
' read through the class name with no instance state. The Option statements must precede the class
' and apply to this file only: Strict On forbids implicit narrowing conversions and late binding,
' Explicit On requires every variable to be declared, and Infer Off together with Strict On makes
' any declaration without an As clause a compile error.
Option Strict On
Option Explicit On
Option Infer Off

''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : JobPropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for JobProxy
''' </summary>
''' -----------------------------------------------------------------------------
Public Class JobPropertyNames
    Public Const AdditionalMessages As String = "AdditionalMessages"
    Public Const AreAuditRecordsAvailable As String = "AreAuditRecordsAvailable"
    Public Const AuditRecords As String = "AuditRecords"
    Public Const CmdletName As String = "CmdletName"
    Public Const CurrentStep As String = "CurrentStep"
    Public Const Description As String = "Description"
    Public Const EndTime As String = "EndTime"
    Public Const ErrorInfo As String = "ErrorInfo"
    Public Const ID As String = "ID"
    ''' <summary>
    ''' The Is-prefixed names, IsCompleted through IsVisible, sit together only because of
    ''' alphabetical order; IsViewOnly sorts before IsVisible because e precedes s.
    ''' </summary>
    Public Const IsCompleted As String = "IsCompleted"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsRestartable As String = "IsRestartable"
    Public Const IsStoppable As String = "IsStoppable"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const IsVisible As String = "IsVisible"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const Name As String = "Name"
    Public Const ObjectType As String = "ObjectType"
    Public Const Owner As String = "Owner"
    Public Const OwnerIdentifier As String = "OwnerIdentifier"
    Public Const Progress As String = "Progress"
    Public Const ProgressValue As String = "ProgressValue"
    ''' <summary>
    ''' PROTipID sorts after ProgressValue under case-insensitive ordering, since g precedes t at
    ''' the fourth letter; its all-caps prefix does not affect placement.
    ''' </summary>
    Public Const PROTipID As String = "PROTipID"
    Public Const ResultName As String = "ResultName"
    Public Const ResultObjectID As String = "ResultObjectID"
    Public Const ResultObjectType As String = "ResultObjectType"
    Public Const ResultObjectTypeName As String = "ResultObjectTypeName"
    Public Const RootStep As String = "RootStep"
    Public Const ServerConnection As String = "ServerConnection"
    Public Const SessionOwner As String = "SessionOwner"
    Public Const Source As String = "Source"
    Public Const StartTime As String = "StartTime"
    Public Const Status As String = "Status"
    Public Const StatusString As String = "StatusString"
    Public Const Steps As String = "Steps"
    Public Const StepsLoaded As String = "StepsLoaded"
    Public Const Target As String = "Target"
    Public Const TargetObjectID As String = "TargetObjectID"
    Public Const TargetObjectType As String = "TargetObjectType"
    Public Const WasNotifiedOfCancel As String = "WasNotifiedOfCancel"

    Public Sub New()

    End Sub
End Class
