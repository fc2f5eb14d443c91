Namespace DataAccess

  ''' <summary>
  ''' Hands out the module's SQL Server data access (VEDataAccessSQL in vVEDataAccess.dll) for the
  ''' connection string set by Initialize. That assembly references this one, so the class is loaded
  ''' by its name. Every call to GetDataAccess gives a new object, which the caller disposes.
  ''' </summary>
  Public Class VEDataAccessFactorySQL
    Private Const c_DataAccessTypeName As String = "prileno.vVE.DataAccess.VEDataAccessSQL, vVEDataAccess"

    Private Shared s_Instance As New VEDataAccessFactorySQL
    Private m_ConnectionString As String

    Private Sub New()
    End Sub

    Public Shared Function GetInstance() As VEDataAccessFactorySQL
      Return s_Instance
    End Function

    Public Sub Initialize(ByVal ConnectionString As String)
      m_ConnectionString = ConnectionString
    End Sub

    Public Function GetDataAccess() As IDataAccess
      Dim dataAccessType As Type = Type.GetType(c_DataAccessTypeName, True)
      Return DirectCast(Activator.CreateInstance(dataAccessType, m_ConnectionString), IDataAccess)
    End Function

  End Class
End Namespace
