Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Writes a dictionary as one "dictionary" element holding an "item" element with a "key" and a
''' "value" element per entry, each serialized with the XmlSerializer of its type; ReadXml reads
''' that form back.
''' </summary>
Public Class XmlSerializerForDictionary

  ''' <summary>
  ''' Each serializer is built once per call and reused for every entry, keys and values alike.
  ''' </summary>
  Public Shared Sub WriteXml(Of TKey, TValue)(ByVal writer As XmlWriter, ByVal dict As Dictionary(Of TKey, TValue))
    Dim keySerializer As New XmlSerializer(GetType(TKey))
    Dim valueSerializer As New XmlSerializer(GetType(TValue))
    writer.WriteStartElement("dictionary")
    For Each entry As KeyValuePair(Of TKey, TValue) In dict
      writer.WriteStartElement("item")
      writer.WriteStartElement("key")
      ' XmlSerializer writes a whole element of its own inside "key", for an Integer key 5 that is
      ' "<int>5</int>", which Deserialize in ReadXml expects back.
      keySerializer.Serialize(writer, entry.Key)
      writer.WriteEndElement()
      writer.WriteStartElement("value")
      valueSerializer.Serialize(writer, entry.Value)
      writer.WriteEndElement()
      writer.WriteEndElement()
    Next
    writer.WriteEndElement()
    writer.Flush()
  End Sub

  Public Shared Sub ReadXml(Of TKey, TValue)(ByVal reader As XmlReader, ByVal dict As Dictionary(Of TKey, TValue))
    Dim keySerializer As New XmlSerializer(GetType(TKey))
    Dim valueSerializer As New XmlSerializer(GetType(TValue))
    ' Skips the declaration and whitespace so the checks below see the "dictionary" element
    ' itself.
    reader.MoveToContent()
    ' An empty dictionary is written as a self-closing "dictionary" element, so there is nothing
    ' to add.
    If reader.IsEmptyElement Then Exit Sub
    reader.ReadStartElement("dictionary")
    reader.MoveToContent()
    ' The loop ends at the first node that is not an "item" element, normally the closing
    ' "dictionary" tag read below.
    While reader.NodeType = XmlNodeType.Element AndAlso reader.Name = "item"
      reader.ReadStartElement("item")
      reader.ReadStartElement("key")
      Dim key As TKey = DirectCast(keySerializer.Deserialize(reader), TKey)
      reader.ReadEndElement()
      reader.ReadStartElement("value")
      Dim value As TValue = DirectCast(valueSerializer.Deserialize(reader), TValue)
      reader.ReadEndElement()
      reader.ReadEndElement()
      ' Entries are added to what dict already holds, so a key already present makes Add throw.
      dict.Add(key, value)
      reader.MoveToContent()
    End While
    reader.ReadEndElement()
  End Sub

End Class
