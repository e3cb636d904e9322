' Saves an object to an XML file with XmlSerializer and loads one back. _Write picks the
' serializer from the object's runtime type, while _read needs the type passed in, so a file
' should be read with the type it was written from. Each method closes its stream in a Finally
' block, even when serialization throws.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Namespace Xml
    Public Class XmlWriter


        Private Shared Sub _Write(ByVal _xmlPath As String, ByVal _data As Object)
            Dim _writer As System.IO.TextWriter

            Try
                ' A Nothing _data fails here, before any file is opened.
                Dim _builder As New Serialization.XmlSerializer(_data.GetType)

                _writer = New System.IO.StreamWriter(_xmlPath)
                _builder.Serialize(_writer, _data)
            Finally
                If Not _writer Is Nothing Then
                    _writer.Close()
                End If
            End Try
        End Sub


        Private Shared Function _read(ByVal _xmlPath As String, ByVal _type As Type) As Object
            Dim _reader As System.IO.TextReader
            Dim _data As Object

            Try
                Dim _builder As New Serialization.XmlSerializer(_type)

                _reader = New System.IO.StreamReader(_xmlPath)
                _data = _builder.Deserialize(_reader)
            Finally
                If Not _reader Is Nothing Then
                    _reader.Close()
                End If
            End Try
            Return _data
        End Function

    End Class
End Namespace
