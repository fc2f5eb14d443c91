' Reads and writes virtual-environment settings and session account credentials through SQL Server
' stored procedures, and turns the results into VirtualEnvironment objects, settings dictionaries
' or DataSets for callers of IDataAccess. Every method runs on the one SqlConnection held in
' m_conMy and opens it only when it is not already open. Only the two session-account methods
' close it afterwards, so the connection can stay open across calls until Dispose. The list
' builder merges the two tables from GetVirtualObjectsWithSettings, and the settings dictionary
' builds on GetSettings. Dispose must be called last, because it clears the shared connection.
Imports prileno.vCCAPI.ObjectTypes
Imports prileno.vCCCommonLib.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports prileno.vSIT
Public Class VEDataAccessSQL
    Implements IDataAccess

    ''' <summary>
    ''' The single connection that every command and adapter in this class runs on; it is opened
    ''' lazily by the first command that needs it.
    ''' </summary>
    Private m_conMy As SqlConnection
    Private Property MyDBConnection() As SqlConnection
        Get
            Return m_conMy
        End Get
        Set(ByVal conMy As SqlConnection)
            m_conMy = conMy
        End Set

    End Property

    Public Sub New()
        Try

            ' The connection is only created here, not opened; the first method call opens it.
            MyDBConnection = New SqlConnection(GetDbProvider.GetConnectionString)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub New(ByVal ConnectionString As String)
        Try
            MyDBConnection = New SqlClient.SqlConnection(ConnectionString)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The caller's connection is used as is, and Dispose later closes and disposes it, so the
    ''' caller hands over its lifetime.
    ''' </summary>
    Public Sub New(ByVal SQLServerConnection As SqlClient.SqlConnection)
        Try
            MyDBConnection = SQLServerConnection
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDataAccess.Dispose
        Try
            If MyDBConnection IsNot Nothing Then
                ' Closing before disposing happens only when the connection is open or in another
                ' non-closed state.
                If MyDBConnection.State <> ConnectionState.Closed Then

                    MyDBConnection.Close()
                End If
                MyDBConnection.Dispose()
            End If
            ' Clearing the field leaves no disposed connection in the property, but methods called
            ' after this have no connection to work with.
            m_conMy = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function CheckModuleInUse(ByVal VEType As VirtualEnvironmentType) As Boolean Implements IDataAccess.CheckModuleInUse
        ' @InUse is seeded with 0 as an InputOutput parameter, so if the procedure never assigns
        ' it the method returns False; a returned 3 gives True and 0 gives False.
        Dim returnParam As SqlParameter = New SqlParameter("@InUse", SqlDbType.Int)
        returnParam.Direction = ParameterDirection.InputOutput
        returnParam.Value = 0
        ' Using disposes only the command; the shared connection stays open for later calls.
        Using comCheckInUse As SqlCommand = New SqlCommand("vVECheckInUse", MyDBConnection)
            With comCheckInUse
                .CommandType = CommandType.StoredProcedure
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                .Parameters.Add(returnParam)
                .Parameters.AddWithValue("@VEType", VEType)
                .ExecuteNonQuery()
            End With
        End Using
        Return Convert.ToInt32(returnParam.Value) > 0
    End Function

    Public Function CopySettings(ByVal SourceID As Integer, ByVal NewItemID As Integer, ByVal Modifier As String) As Boolean Implements IDataAccess.CopySettings
        Dim comCopySettings As SqlCommand = New SqlCommand("dbo.vVECopySettings", MyDBConnection)
        Try
            With comCopySettings
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@SourceID", SourceID)
                .Parameters.AddWithValue("@NewID", NewItemID)
                .Parameters.AddWithValue("@Modifier", Modifier)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                .ExecuteNonQuery()
            End With
            ' True is returned whenever the procedure runs; any failure reaches the caller as the
            ' rethrown exception, never as False.
            Return True
        Catch ex As Exception
            Throw
        Finally
            If comCopySettings IsNot Nothing Then
                comCopySettings.Dispose()
            End If
        End Try
    End Function

    Public Function DeleteSettings(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType) As Boolean Implements IDataAccess.DeleteSettings
        Dim comDeleteSettings As SqlCommand = New SqlCommand("dbo.vVEDeleteSettings", MyDBConnection)
        Try
            With comDeleteSettings
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@ObjectID", ObjectID)
                .Parameters.AddWithValue("@Type", Type)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Throw
        Finally
            If comDeleteSettings IsNot Nothing Then
                comDeleteSettings.Dispose()
            End If
        End Try
    End Function

    Public Function GetEnvironmentSessionAccount(ByVal EnvironmentID As Integer, ByVal Identity As String) As VirtualEnvironment Implements IDataAccess.GetEnvironmentSessionAccount
        Dim comGetSessionAccount As SqlCommand = New SqlCommand("dbo.vVEGetSessionAccount", MyDBConnection)
        Dim veTemp As VirtualEnvironment = Nothing
        Try
            With comGetSessionAccount
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@EnvironmentID", EnvironmentID)
                .Parameters.AddWithValue("@Identity", Identity)
                ' Output NVarChar parameters need a Size, and 500 characters is the most the
                ' username or password can return.
                Dim parUsername As SqlParameter = New SqlParameter
                With parUsername
                    .Direction = ParameterDirection.Output
                    .ParameterName = "@Username"
                    .IsNullable = True
                    .Size = 500
                    .SqlDbType = SqlDbType.NVarChar
                End With
                .Parameters.Add(parUsername)
                Dim parPassword As SqlParameter = New SqlParameter
                With parPassword
                    .Direction = ParameterDirection.Output
                    ' "@Accountword" is the parameter name the procedure expects for the password.
                    .ParameterName = "@Accountword"
                    .Size = 500
                    .IsNullable = True
                    .SqlDbType = SqlDbType.NVarChar
                End With
                .Parameters.Add(parPassword)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                .ExecuteNonQuery()
                ' A DBNull username means no account is stored, so Nothing is returned; the
                ' password is not checked and becomes an empty string if it is DBNull.
                If Not TypeOf parUsername.Value Is DBNull Then
                    veTemp = New VirtualEnvironment
                    ' DBIndex and Index both take the environment ID, as in the other builders
                    ' here.
                    veTemp.DBIndex = EnvironmentID
                    veTemp.Index = EnvironmentID
                    veTemp.Username = parUsername.Value.ToString
                    veTemp.Password = parPassword.Value.ToString
                End If
            End With
            Return veTemp
        Catch ex As Exception
            Throw
        Finally
            If comGetSessionAccount IsNot Nothing Then
                ' Unlike most methods here, this closes the shared connection, so the next command
                ' reopens it.
                comGetSessionAccount.Connection.Close()
                comGetSessionAccount.Dispose()
            End If
        End Try

    End Function

    Public Function GetParentTemplateFolderID(ByVal ObjectType As prileno.vCCAPI.ObjectTypes) As Integer Implements IDataAccess.GetParentTemplateFolderID
        ' vVEGetParentTemplateFolderID
        Dim comGetParentTemplateFolder As SqlCommand = New SqlCommand("dbo.vVEGetParentTemplateFolderID", MyDBConnection)
        Try
            With comGetParentTemplateFolder
                .CommandType = CommandType.StoredProcedure

                .Parameters.AddWithValue("@ObjectType", ObjectType)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                ' ExecuteScalar returns the first column of the first row; with no rows it yields
                ' Nothing, which Convert.ToInt32 turns into 0.
                Return Convert.ToInt32(.ExecuteScalar)

            End With
        Finally
            If comGetParentTemplateFolder IsNot Nothing Then
                comGetParentTemplateFolder.Dispose()
            End If
        End Try

    End Function

    Public Function GetVirtualEnvironment(ByVal EnvironmentIndex As Integer, ByVal VEType As VirtualEnvironmentType) As VirtualEnvironment Implements IDataAccess.GetVirtualEnvironment
        Dim sdaVE As SqlDataAdapter = New SqlDataAdapter("dbo.vVEGetObjectWithSettings", MyDBConnection)

        Dim VEDS As DataSet = New DataSet
        Try
            With sdaVE.SelectCommand
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@ObjectID", EnvironmentIndex)
                .Parameters.AddWithValue("@ObjectType", VEType)

                ' Fill opens the connection if it is closed and closes it again afterwards, so no
                ' explicit Open is needed.
                sdaVE.Fill(VEDS, "Objects")
            End With
            Dim veTemp As VirtualEnvironment = New VirtualEnvironment
            With veTemp
                .DBIndex = EnvironmentIndex
                .Index = EnvironmentIndex

                ' Each row is one setting of the same object and carries the object's Name, so
                ' DisplayName is rewritten per row; with no rows a VirtualEnvironment with only
                ' the indexes set is still returned.
                For Each drVeSettings As DataRow In VEDS.Tables("Objects").Rows
                    .DisplayName = drVeSettings.Item("Name").ToString
                    ' Setting IDs other than the four handled cases are ignored.
                    Select Case DirectCast(drVeSettings.Item("SettingID"), VESettings)
                        Case VESettings.Password
                            ' Empty stored passwords are skipped, so Decrypt only receives
                            ' non-empty text and Password keeps its default.
                            If drVeSettings.Item("SettingValue").ToString.Length > 0 Then
                                .Password = vSIT.vSecureIT.Decrypt(drVeSettings.Item("SettingValue").ToString)
                            End If
                        Case VESettings.Port
                            ' A non-numeric port value makes Convert.ToInt32 throw, and the
                            ' exception propagates.
                            .Port = Convert.ToInt32(drVeSettings.Item("SettingValue"))
                        Case VESettings.Username
                            .Username = drVeSettings.Item("SettingValue").ToString
                        Case VESettings.ServerAddress
                            .ServerAddress = drVeSettings.Item("SettingValue").ToString
                    End Select

                Next
            End With
            Return veTemp
        Catch ex As Exception
            Throw
        Finally
            If sdaVE IsNot Nothing Then
                sdaVE.Dispose()
            End If

        End Try
    End Function

    Public Function GetVirtualObjectsWithSettings(ByVal ObjectType As vCCAPI.ObjectTypes) As DataSet Implements IDataAccess.GetVirtualObjectsWithSettings
        Dim sdaVE As SqlDataAdapter = New SqlDataAdapter("dbo.vVEGetObjects", MyDBConnection)
        Dim dsVE As DataSet = New DataSet
        Try
            With sdaVE.SelectCommand
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@ObjectType", ObjectType)
                sdaVE.Fill(dsVE, "Objects")

                ' The second Fill reuses the same command and its @ObjectType parameter, so the
                ' settings procedure receives the same object type as the object list.
                .CommandText = "vVEGetSettings4Objects"

                ' The table names "Objects" and "ObjectSettings" are what
                ' GetVirtualEnvironmentListWithSettings reads.
                sdaVE.Fill(dsVE, "ObjectSettings")
            End With

        Catch ex As Exception
            Throw
        Finally
            If sdaVE IsNot Nothing Then
                sdaVE.Dispose()
            End If

        End Try

        Return dsVE
    End Function

    Public Function GetVirtualEnvironmentListWithSettings(ByVal ObjectType As prileno.vCCAPI.ObjectTypes) As System.Collections.Generic.Dictionary(Of Integer, VirtualEnvironment) Implements IDataAccess.GetVirtualEnvironmentListWithSettings
        Dim VEList As Dictionary(Of Integer, VirtualEnvironment) = New Dictionary(Of Integer, VirtualEnvironment)
        Dim VEDS As DataSet = Nothing
        Try
            VEDS = GetVirtualObjectsWithSettings(ObjectType)
            ' One VirtualEnvironment acts as a template: it is cleared for each object row and its
            ' Clone is what goes into the dictionary.
            Dim VEItem As VirtualEnvironment = New VirtualEnvironment
            Dim Index As Integer
            For Each drVeSettings As DataRow In VEDS.Tables("Objects").Rows
                VEItem.Clear()
                Index = Convert.ToInt32(drVeSettings.Item("DataItemID"))
                VEItem.DBIndex = Index
                VEItem.Index = Index
                VEItem.DisplayName = drVeSettings.Item("Name").ToString
                ' Add throws if two rows share a DataItemID.
                VEList.Add(Index, DirectCast(VEItem.Clone, VirtualEnvironment))
            Next

            For Each drVeSettings As DataRow In VEDS.Tables("ObjectSettings").Rows
                Index = Convert.ToInt32(drVeSettings.Item("ObjectID"))
                ' Settings whose ObjectID has no row in the object table are skipped.
                If Not VEList.ContainsKey(Index) Then
                    Continue For
                End If
                Select Case DirectCast(drVeSettings.Item("SettingID"), VESettings)
                    Case VESettings.Password
                        ' Here the value is decrypted even when it is empty, unlike in
                        ' GetVirtualEnvironment.
                        VEList(Index).Password = vSIT.vSecureIT.Decrypt(drVeSettings.Item("SettingValue").ToString)
                        ' An empty decrypted password skips the account-type step, so only objects
                        ' with a non-empty password are marked SessionAccount.
                        If String.IsNullOrEmpty(VEList(Index).Password) Then Continue For
                        VEList(Index).AccountType = VEAccountUseCase.SessionAccount
                    Case VESettings.Port
                        VEList(Index).Port = Convert.ToInt32(drVeSettings.Item("SettingValue"))
                    Case VESettings.Username
                        VEList(Index).Username = drVeSettings.Item("SettingValue").ToString
                    Case VESettings.ServerAddress
                        VEList(Index).ServerAddress = drVeSettings.Item("SettingValue").ToString
                End Select

            Next
        Catch ex As Exception
            Throw
        Finally
            If VEDS IsNot Nothing Then
                ' The DataSet can be disposed because all values have already been copied into the
                ' dictionary.
                VEDS.Dispose()
            End If
        End Try
        Return VEList
    End Function

    Public Function GetSettings(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType) As DataSet Implements IDataAccess.GetSettings
        Dim sdaVE As SqlDataAdapter = New SqlDataAdapter("dbo.vVEGetSettings", MyDBConnection)
        Dim dsVE As DataSet = New DataSet
        Try
            With sdaVE.SelectCommand
                ' vVEGetSettings
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@ObjectID", ObjectID)
                .Parameters.AddWithValue("@Type", Type)

                sdaVE.Fill(dsVE, "VESettings")
                With dsVE.Tables("VESettings")
                    ' Keying the table on ID lets callers find rows with Rows.Find before they
                    ' edit them and pass the DataSet back to SetSettings.
                    .PrimaryKey = New DataColumn() {dsVE.Tables("VESettings").Columns("ID")}
                End With
            End With

        Catch ex As Exception
            Throw
        Finally
            If sdaVE IsNot Nothing Then
                sdaVE.Dispose()
            End If

        End Try
        Return dsVE
    End Function
    Public Function GetSettingsDictionary(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType) As Dictionary(Of VESettings, String) Implements IDataAccess.GetSettingsDictionary
        Dim VEDS As DataSet = New DataSet
        Dim veTemp As Dictionary(Of VESettings, String) = New Dictionary(Of VESettings, String)
        Try
            ' GetSettings replaces the empty DataSet created above, and the Finally block disposes
            ' the returned one.
            VEDS = GetSettings(ObjectID, Type)
            If VEDS IsNot Nothing Then
                For Each drVe As DataRow In VEDS.Tables("VESettings").Rows
                    ' Add throws if the same SettingID appears twice for the object; the values
                    ' are kept as strings, with no decryption.
                    veTemp.Add(DirectCast(drVe("SettingID"), VESettings), drVe("SettingValue").ToString)
                Next
            End If
        Catch ex As Exception
            Throw
        Finally
            If VEDS IsNot Nothing Then
                VEDS.Dispose()
            End If

        End Try
        Return veTemp
    End Function

    Public Function SetEnvironmentSessionAccount(ByVal EnvironmentID As Integer, ByVal Identity As String, ByVal Username As String, ByVal Password As String) As Boolean Implements IDataAccess.SetEnvironmentSessionAccount
        Dim comSetSessionAccount As SqlCommand = New SqlCommand("dbo.vVESetSessionAccount", MyDBConnection)
        Try
            With comSetSessionAccount
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@EnvironmentID", EnvironmentID)
                .Parameters.AddWithValue("@Identity", Identity)
                .Parameters.AddWithValue("@Username", Username)
                .Parameters.AddWithValue("@Accountword", Password)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                .ExecuteNonQuery()
            End With

            Return True
        Catch ex As Exception
            Throw
        Finally
            If comSetSessionAccount IsNot Nothing Then
                comSetSessionAccount.Connection.Close()
                comSetSessionAccount.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' SettingID is passed ByRef but is only read here.
    ''' </summary>
    Public Function SetSetting(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType, ByRef SettingID As VESettings, ByVal SettingValue As String, ByVal Modifier As String) As Boolean Implements IDataAccess.SetSetting
        Dim comaddSettings As SqlCommand = New SqlCommand("dbo.vVESetSetting", MyDBConnection)
        Try
            With comaddSettings
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@ObjectID", ObjectID)
                .Parameters.AddWithValue("@Type", Type)
                .Parameters.AddWithValue("@SettingID", SettingID)
                .Parameters.AddWithValue("@SettingValue", SettingValue)
                .Parameters.AddWithValue("@Modifier", Modifier)
                If .Connection.State <> ConnectionState.Open Then .Connection.Open()
                .ExecuteNonQuery()

            End With

            Return True
        Catch ex As Exception
            Throw
        Finally
            If comaddSettings IsNot Nothing Then

                comaddSettings.Dispose()
            End If
        End Try

    End Function

    Public Function SetSettings(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType, ByVal Settings As System.Data.DataSet) As Boolean Implements IDataAccess.SetSettings
        Dim sdaVE As SqlDataAdapter = New SqlDataAdapter("dbo.vVEGetSettings", MyDBConnection)
        ' The command builder generates insert, update and delete commands from the schema of the
        ' select procedure, so the procedure must return the table's key column.
        Dim scbVE As SqlCommandBuilder = New SqlCommandBuilder(sdaVE)
        Try
            With sdaVE.SelectCommand
                ' vVEGetSettings
                .CommandType = CommandType.StoredProcedure
                .Parameters.AddWithValue("@ObjectID", ObjectID)
                .Parameters.AddWithValue("@Type", Type)

            End With
            ' Update runs only when the "VESettings" table, such as the one GetSettings returns,
            ' has added, modified or deleted rows; with no changes nothing is sent. Update opens
            ' and closes the connection itself.
            If Settings.Tables("VESettings").GetChanges IsNot Nothing Then
                sdaVE.Update(Settings.Tables("VESettings"))

            End If
            Return True
        Catch ex As Exception
            Throw
        Finally
            If sdaVE IsNot Nothing Then
                sdaVE.Dispose()
            End If
            ' The builder is disposed after the adapter it was attached to.
            scbVE.Dispose()
        End Try

    End Function
End Class
