' Checks one XML file against the schema named in the application settings and returns the first
' failure as text, or an empty string when the whole file reads through. Validation happens only
' while the reader is advanced, so the file is read node by node to the end.
Imports System.Xml
Imports System.Configuration
Imports System.Xml.Schema

Public Class clsValidateXML
    Public Function validateXML(ByVal XMLFileName As String) As String
        ' Load the XML document strict
        ' This is tjhe same mechanism used in the site map indexer

        Dim err_message As String = ""

        Dim settings As XmlReaderSettings = New XmlReaderSettings()


        settings.CloseInput = True
        settings.IgnoreComments = True


        Dim schemas As XmlSchemaSet = New XmlSchemaSet()

        Try
            schemas.Add(ConfigurationManager.AppSettings("pg_namespace_protocol"), ConfigurationManager.AppSettings("pg_xmlschema"))

            settings.Schemas = schemas
            settings.ValidationType = ValidationType.Schema
            settings.ValidationFlags = settings.ValidationFlags + XmlSchemaValidationFlags.ProcessSchemaLocation

        Catch ex As Exception
            ' If the schema cannot be loaded, validation is never switched on, so only
            ' well-formedness is checked and this message is returned unless a read error replaces
            ' it.
            err_message = "Error : " & ex.Message

        End Try

        Dim reader = XmlReader.Create(XMLFileName, settings)

        Try

            While reader.Read

            End While

        Catch ex As Xml.XmlException
            err_message = "Validation error : " & ex.Message & "LineNumber = " & ex.LineNumber.ToString & " LinePosition = " & ex.LinePosition.ToString
        Catch ex As XmlSchemaException
            err_message = "Validation error : " & ex.Message & "LineNumber = " & ex.LineNumber.ToString & " LinePosition = " & ex.LinePosition.ToString
        Finally
            reader.Close()
        End Try

        validateXML = err_message
    End Function
End Class
