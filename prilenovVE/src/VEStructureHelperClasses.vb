''' <summary>
''' Plain data holders: an event record, an operating system entry, a run-as account entry and a
''' subnet with its VLAN settings. The operating system and account classes chain their
''' parameterless constructor into the full one, so every property starts as Nothing. VESubnetVLan
''' routes all shorter constructors into the seven-argument one, which alone assigns its properties;
''' Copy reuses that constructor and Clone returns Copy. Its ToString builds a label from the subnet
''' and whichever VLAN IDs are enabled.
''' </summary>
Public Class VEEvent
  Implements ICloneable

  Public EventDescription As String
  Public Username As String
  Public Target As String
  Public TaskDescription As String
  Public EventTime As DateTime

  ''' <summary>
  ''' All copied members are strings or DateTime, so the clone does not depend on the source.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim ev As New VEEvent
    With ev
      .EventDescription = Me.EventDescription
      .EventTime = Me.EventTime
      .Target = Me.Target
      .TaskDescription = Me.TaskDescription
      .Username = Me.Username
    End With
    Return ev
  End Function
End Class
Public Class VEOperatingSystem
  Public Property Name As String
  Public Property ID As String
  Public Property Description As String
  Public Property Tag As Object
  ''' <summary>
  ''' All four members start as Nothing.
  ''' </summary>
  Public Sub New()
    Me.New(Nothing, Nothing, Nothing, Nothing)
  End Sub
  Public Sub New(name As String, id As String, description As String, tag As Object)
    Me.Name = name
    Me.ID = id
    Me.Description = Description
    Me.Tag = tag
  End Sub
End Class
Public Class VERunAsAccount
  Public Property Name As String
  Public Property ID As String
  Public Property Description As String
  Public Property UserRole As String
  Public Property Tag As Object
  Public Sub New()
    ' As with VEOperatingSystem, every property, UserRole included, starts as Nothing.
    Me.New(Nothing, Nothing, Nothing, Nothing, Nothing)
  End Sub
  Public Sub New(name As String, id As String, description As String, userRole As String, tag As Object)
    Me.Name = name
    Me.ID = id
    Me.Description = description
    Me.UserRole = userRole
    Me.Tag = tag
  End Sub
End Class
Public Class VESubnetVLan
  Implements ICloneable
  Public Property Subnet As String
  Public Property VLanID As Integer
  Public Property SecondaryVLanID As Integer
  Public Property IsVLanEnabled As Boolean
  Public Property IsSecondaryVLanEnabled As Boolean
  Public Property SupportsDHCP As Boolean
  Public Property IsAssignedToVMSubnet As Boolean

  Public Sub New()
    ' Subnet starts as an empty string, both IDs start at 0 and all flags start False.
    Me.New(String.Empty, 0, False, False, False)
  End Sub

  Public Sub New(Subnet As String, VLanID As Integer)
    ' Nothing converts to 0 for the secondary VLAN ID and to False for its flag.
    Me.New(Subnet, VLanID, False, False, False, Nothing, Nothing)
  End Sub

  ''' <summary>
  ''' Leaves the secondary VLAN unset, the same way as the two-argument constructor does.
  ''' </summary>
  Public Sub New(Subnet As String, VLanID As Integer, IsVLanEnabled As Boolean, SupportsDHCP As Boolean, IsAssignedToVMSubnet As Boolean)
    Me.New(Subnet, VLanID, IsVLanEnabled, SupportsDHCP, IsAssignedToVMSubnet, Nothing, Nothing)
  End Sub
  ''' <summary>
  ''' The secondary VLAN ID and its flag come last, after IsAssignedToVMSubnet, not next to VLanID
  ''' as the properties are declared. Positional callers must follow this order.
  ''' </summary>
  Public Sub New(Subnet As String, VLanID As Integer, IsVLanEnabled As Boolean, SupportsDHCP As Boolean, IsAssignedToVMSubnet As Boolean, SecondaryVLanID As Integer, IsSecondaryVLanEnabled As Boolean)
    Me.Subnet = Subnet
    Me.VLanID = VLanID
    Me.SecondaryVLanID = SecondaryVLanID
    Me.IsVLanEnabled = IsVLanEnabled
    Me.IsSecondaryVLanEnabled = IsSecondaryVLanEnabled
    Me.SupportsDHCP = SupportsDHCP
    Me.IsAssignedToVMSubnet = IsAssignedToVMSubnet
  End Sub
  ''' <summary>
  ''' Returns the typed Copy as Object.
  ''' </summary>
  Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
    Return Me.Copy
  End Function
  ''' <summary>
  ''' Passes all seven values in the order the constructor expects.
  ''' </summary>
  Public Function Copy() As VESubnetVLan
    Return New VESubnetVLan(Me.Subnet, Me.VLanID, Me.IsVLanEnabled, Me.SupportsDHCP, Me.IsAssignedToVMSubnet, Me.SecondaryVLanID, Me.IsSecondaryVLanEnabled)
  End Function
  ''' <summary>
  ''' The secondary ID is shown only when both flags are set, and IsSecondaryVLanEnabled is ignored
  ''' while IsVLanEnabled is False. For example, Subnet "A", VLanID 10 and SecondaryVLanID 20 give
  ''' "A-10 20" with both flags on, "A-10" with only the first on, and "A" when the first is off.
  ''' </summary>
  Public Overrides Function ToString() As String
    If IsVLanEnabled Then
      If IsSecondaryVLanEnabled Then
        Return String.Format("{0}-{1} {2}", Subnet, VLanID, SecondaryVLanID)
      Else
        Return String.Format("{0}-{1}", Subnet, VLanID)
      End If
    End If
    Return Subnet
  End Function

End Class
