Namespace Dialogs

    ''' <summary>
    ''' Carries a datastore cluster and the machines to place on it. Handlers set
    ''' CanUseStorageDrsRecommendation to False when the cluster's recommendation must not be used.
    ''' </summary>
    Public Class CanUseStorageDrsRecommendationEventArgs
        Inherits EventArgs

        Public Sub New(ByVal datastoreCluster As VEStructureItem, ByVal virtualMachines As List(Of VirtualMachine))
            MyBase.New()

            Me.m_DatastoreCluster = datastoreCluster
            Me.m_VirtualMachines = virtualMachines
            Me.CanUseStorageDrsRecommendation = True

        End Sub

        Private m_DatastoreCluster As VEStructureItem
        Public ReadOnly Property DatastoreCluster() As VEStructureItem
            Get
                Return Me.m_DatastoreCluster
            End Get
        End Property

        Private m_VirtualMachines As List(Of VirtualMachine)
        Public ReadOnly Property VirtualMachines() As List(Of VirtualMachine)
            Get
                Return Me.m_VirtualMachines
            End Get
        End Property

        Public Property CanUseStorageDrsRecommendation() As Boolean

    End Class
End Namespace
