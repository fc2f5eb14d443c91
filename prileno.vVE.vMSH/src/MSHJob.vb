' Carries the state of one job: its identity, owner, status text, progress, timing, result and
' target references, and any errors. Steps form a tree: RootStep is the top and CurrentStep is the
' one running. There is no constructor, so every property, including the lists, is Nothing until
' assigned.
Option Strict On
Option Explicit On

Public Class MSHJob
    Public Property AdditionalMessages As List(Of MSHErrorInfo)
    Public Property AreAuditRecordsAvailable As Boolean?
    Public Property AuditRecords As List(Of String)
    Public Property CmdletName As String
    ''' <summary>
    ''' Points at the step in progress; together with RootStep it refers to MSHJobStep objects in
    ''' the same tree.
    ''' </summary>
    Public Property CurrentStep As MSHJobStep
    Public Property Description As String
    Public Property EndTime As DateTime?
    Public Property ErrorInfo As MSHErrorInfo
    Public Property ID As String
    Public Property IsCompleted As Boolean?
    Public Property IsFullyCached As Boolean?
    Public Property IsRestartable As Boolean?
    Public Property IsStoppable As Boolean?
    Public Property IsViewOnly As Boolean?
    Public Property IsVisible As Boolean?
    Public Property MarkedForDeletion As Boolean?
    Public Property Name As String
    Public Property Owner As String
    Public Property OwnerIdentifier As String
    Public Property Progress As String
    ''' <summary>
    ''' Numeric progress kept apart from the Progress text, and Nothing when unknown.
    ''' </summary>
    Public Property ProgressValue As Integer?
    Public Property ResultName As String
    Public Property ResultObjectID As String
    Public Property ResultObjectType As String
    Public Property ResultObjectTypeName As String
    Public Property RootStep As MSHJobStep
    Public Property ServerConnection As MSHVMMServer
    Public Property SessionOwner As String
    Public Property Source As String
    Public Property StartTime As DateTime?
    Public Property Status As String
    Public Property StatusString As String
    ''' <summary>
    ''' Nothing by default; StepsLoaded tells whether this list has been filled.
    ''' </summary>
    Public Property Steps As List(Of MSHJobStep)
    Public Property StepsLoaded As Boolean?
    Public Property Target As String
    Public Property TargetObjectID As String
    Public Property TargetObjectType As String
    Public Property WasNotifiedOfCancel As Boolean?

End Class
