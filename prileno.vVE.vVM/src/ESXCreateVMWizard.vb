Imports prileno.vVE.Controls.WizardControls

Namespace prileno.vVE.vVM
    ''' <summary>
    ''' The create, clone, copy and edit wizard of ESX environments: the shared wizard with the IPv4
    ''' settings of a cloned Windows guest; the datacenter and cluster of the chosen host complete
    ''' the placement.
    ''' </summary>
    Public Class ESXCreateVMWizard
        Inherits vVE.Dialogs.BasicCreateVMWizard

        ''' <summary>
        ''' The tree creates the wizard by its class name, so it has no arguments.
        ''' </summary>
        Public Sub New()
            MyBase.New(VirtualEnvironmentType.ESX)
        End Sub

        Protected Overrides Function NewGuestSettingsPage() As WindowsGuestIPv4SettingsPage
            Return New WindowsGuestIPv4SettingsPage(2, MainStrings, False, VEType)
        End Function

        ''' <summary>
        ''' The target of a clone starts at the datacenter and cluster of the source machine.
        ''' </summary>
        Protected Overrides Function CloneDefaults() As PropertiesToCommit
            Dim defaults As PropertiesToCommit = MyBase.CloneDefaults()
            If SourceMachine IsNot Nothing Then
                defaults.Datacenter = New VEStructureItem(SourceMachine.DatacenterName, SourceMachine.DatacenterIdentifier, VEStructureTypes.Datacenter)
                defaults.Cluster = New VEStructureItem(SourceMachine.ClusterName, SourceMachine.ClusterIdentifier, VEStructureTypes.Cluster)
            End If
            Return defaults
        End Function

        ''' <summary>
        ''' The target page offers the hosts; the datacenter and cluster of the chosen host complete
        ''' the placement.
        ''' </summary>
        Protected Overrides Sub CompletePlacement(ByVal props As CreatePropertiesToCommit)
            If EnvironmentConnector Is Nothing OrElse props.Host Is Nothing OrElse String.IsNullOrEmpty(props.Host.Identifier) Then Exit Sub
            If String.IsNullOrEmpty(props.Datacenter.Identifier) Then props.Datacenter = If(EnvironmentConnector.GetObjectDatacenter(props.Host), props.Datacenter)
            If String.IsNullOrEmpty(props.Cluster.Identifier) Then props.Cluster = If(EnvironmentConnector.GetObjectCluster(props.Host), props.Cluster)
        End Sub

    End Class
End Namespace
