Imports System.Data.SqlClient

Partial Public Class VEDataAccessSQL

    ''' <summary>
    ''' The machines of an environment that are assigned to objects: per environment DBIndex, the
    ''' machine identifiers with the names of the objects they are assigned to.
    ''' </summary>
    Public Function GetAssignedVirtualMachines(ByVal EnvironmentID As Integer) As SortedList(Of Integer, Dictionary(Of String, String)) Implements IDataAccess.GetAssignedVirtualMachines
        ' The command is created before the Try so that the Finally block disposes it. The shared
        ' MyDBConnection is only opened here and is never closed by this method.
        Dim comGetAssigned As SqlCommand = New SqlCommand("dbo.vVEGetAssignedVirtualMachines", MyDBConnection)
        Dim lstAssigned As New SortedList(Of Integer, Dictionary(Of String, String))
        Try
            With comGetAssigned
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@EnvironmentID", EnvironmentID)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                Using drAssigned As SqlDataReader = .ExecuteReader()
                    While drAssigned.Read()
                        Dim intEnvironment As Integer = Convert.ToInt32(drAssigned.Item("EnvironmentID"))
                        ' Rows are grouped by the EnvironmentID column each row returns, so each
                        ' environment gets its own inner dictionary the first time it appears.
                        If Not lstAssigned.ContainsKey(intEnvironment) Then lstAssigned.Add(intEnvironment, New Dictionary(Of String, String))
                        ' The indexer overwrites instead of throwing on duplicates. For rows
                        ' (5,"a","X") then (5,"a","Y"), the result holds {5: {a: "Y"}}.
                        lstAssigned(intEnvironment)(drAssigned.Item("VMIdentifier").ToString) = drAssigned.Item("Name").ToString
                    End While
                End Using
            End With
            ' When no rows come back, an empty list is returned, not Nothing.
            Return lstAssigned
        Finally
            If comGetAssigned IsNot Nothing Then
                comGetAssigned.Dispose()
            End If
        End Try
    End Function

End Class
