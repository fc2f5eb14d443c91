' Declares a Friend class of ten String constants, each value spelling its identifier, usable only
' within this assembly; the Option statements ahead of it forbid implicit narrowing, late binding,
' undeclared variables and untyped declarations in this file.
Option Strict On
Option Explicit On
Option Infer Off

''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : LibrarySharePropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for LibraryShareProxy
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class LibrarySharePropertyNames
    Public Const Description As String = "Description"
    Public Const ID As String = "ID"
    Public Const IsFullyCached As String = "IsFullyCached"
    Public Const IsViewOnly As String = "IsViewOnly"
    Public Const LibraryServer As String = "LibraryServer"
    Public Const MarkedForDeletion As String = "MarkedForDeletion"
    Public Const Name As String = "Name"
    Public Const ObjectType As String = "ObjectType"
    ''' <summary>
    ''' Inside this class the simple name Path binds to this constant, so code added here that needs
    ''' System.IO.Path must qualify it.
    ''' </summary>
    Public Const Path As String = "Path"
    Public Const ServerConnection As String = "ServerConnection"

    Public Sub New()

    End Sub
End Class
