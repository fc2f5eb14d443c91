#Region "Common"
''' <summary>
''' The result with of System.Convert.Tostring(boolean) method is "True" or "False" word
''' A number "0" or "1" is necessary to use for comperation so, in the use of these characters
''' function and their reverse function are used
''' </summary>
Public Class VELogicHelperClass
  ''' <summary>
  ''' Return a string "0" or "1" instead of "True" or "False" of System.Convert.Tostring() function
  ''' </summary>
  ''' <param name="BooleanIn"></param>
  ''' <returns></returns>
  Public Shared Function BooleanToString(ByVal BooleanIn As Boolean) As String

    ' Convert.ToInt16 maps True to 1, unlike CInt, which gives -1. Math.Abs keeps the result at
    ' "1" or "0" either way.
    Return Math.Abs(Convert.ToInt16(BooleanIn)).ToString

  End Function

  ''' <summary>
  ''' Return a Boolean based on a string "0" or "1"
  ''' </summary>
  ''' <param name="StringIn"></param>
  ''' <returns></returns>
  Public Shared Function StringToBoolean(ByVal StringIn As String) As Boolean

    ' Only the exact string "1" gives True. "True", " 1" and Nothing all give False.
    If StringIn = "1" Then
      Return True
    Else
      Return False
    End If

  End Function

  ''' <summary>
  ''' Old tools still count as usable. Every other status returns False.
  ''' </summary>
  Public Shared Function GuestSystemFunctionsAvailable(CurrentToolsStatus As VMToolsStatus) As Boolean
    Select Case CurrentToolsStatus
      Case VMToolsStatus.ToolsOld, VMToolsStatus.ToolsOk
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Returns String.Empty for Nothing, which StringToDictionary turns back into Nothing.
  ''' </summary>
  Public Shared Function DictionaryToString(Of TKey, TValue)(ByVal dict As Dictionary(Of TKey, TValue)) As String
    If dict IsNot Nothing Then
      Dim sw As New System.IO.StringWriter
      Dim writer As System.Xml.XmlTextWriter = New System.Xml.XmlTextWriter(sw)
      XmlSerializerForDictionary.WriteXml(writer, dict)
      Return sw.ToString
    End If
    Return String.Empty
  End Function

  Public Shared Function StringToDictionary(Of TKey, TValue)(dictSerialized As String) As Dictionary(Of TKey, TValue)
    If String.IsNullOrEmpty(dictSerialized) Then
      Return Nothing
    End If
    Dim reader As New System.IO.StringReader(dictSerialized)
    Dim xmlReader As New Xml.XmlTextReader(reader)
    ' DTDs are rejected and no external resources are resolved while reading.
    xmlReader.DtdProcessing = Xml.DtdProcessing.Prohibit
    xmlReader.XmlResolver = Nothing
    Dim dict As New Dictionary(Of TKey, TValue)
    XmlSerializerForDictionary.ReadXml(Of TKey, TValue)(xmlReader, dict)
    Return dict
  End Function

  ''' <summary>
  ''' Unlike DictionaryToString, this returns Nothing for a Nothing list.
  ''' </summary>
  Public Shared Function ListToString(Of T)(list As List(Of T)) As String
    If list IsNot Nothing Then
      Dim sw As New System.IO.StringWriter
      Dim writer As System.Xml.XmlTextWriter = New System.Xml.XmlTextWriter(sw)
      Dim xmls As New System.Xml.Serialization.XmlSerializer(list.GetType)
      xmls.Serialize(writer, list)
      Return sw.ToString
    End If
    Return Nothing
  End Function
  Public Shared Function StringToList(Of T)(dictSerialized As String) As List(Of T)
    If String.IsNullOrEmpty(dictSerialized) Then
      Return Nothing
    End If
    Dim reader As New System.IO.StringReader(dictSerialized)
    Dim xmlReader As New Xml.XmlTextReader(reader)
    xmlReader.DtdProcessing = Xml.DtdProcessing.Prohibit
    xmlReader.XmlResolver = Nothing
    ' Moves the reader onto the first node before XmlSerializer reads the document.
    xmlReader.Read()
    Dim deserializer As New Xml.Serialization.XmlSerializer(GetType(List(Of T)))
    Dim list As List(Of T) = CType(deserializer.Deserialize(xmlReader), List(Of T))
    Return list
  End Function
End Class

#End Region
