' Reads a form-definition XML file as a stream and turns its titulo, parrafo and pregunta elements
' into a list of campo objects, in document order. parseXMLToObj does all the reading. parseXML
' and parseXMLWithoutEncoding both call it and serialize the list to JSON; parseXML also
' URL-encodes that JSON. The first element in the file must be formulario, or the parse throws.
Imports System.Xml
Imports System.IO
Imports System.Web.Script.Serialization
Imports System.Web

Public Class xmlParser

    Public Shared Function parseXML(ByVal xmlPath As String) As String
        Dim listaCamposEncontrados As List(Of campo) = parseXMLToObj(xmlPath)

        Dim jss As New JavaScriptSerializer
        ' The JSON is URL-encoded, so quotes, braces and spaces come back escaped;
        ' parseXMLWithoutEncoding returns the same JSON without this step.
        Return HttpUtility.UrlEncode(jss.Serialize(listaCamposEncontrados))
    End Function

    Public Shared Function parseXMLWithoutEncoding(ByVal xmlPath As String) As String
        Dim listaCamposEncontrados As List(Of campo) = parseXMLToObj(xmlPath)

        Dim jss As New JavaScriptSerializer
        Return jss.Serialize(listaCamposEncontrados)
    End Function

    Public Shared Function parseXMLToObj(ByVal xmlPath As String) As List(Of campo)
        Dim listaCamposEncontrados As List(Of campo) = New List(Of campo)
        ' Stays True until a formulario element is read. Any other element read while it is True
        ' aborts the parse, so formulario must come first.
        Dim errorEstructura As Boolean = True

        Using reader As XmlReader = XmlReader.Create(xmlPath)
            While reader.Read()
                ' A new campo is created for every node, but one is added to the list only for
                ' titulo, parrafo or pregunta elements.
                Dim campoNuevo As campo = New campo

                Select Case reader.NodeType
                    Case XmlNodeType.Element
                        If reader.Name = "formulario" Then
                            errorEstructura = False
                        Else
                            If errorEstructura Then
                                Throw New Exception("El XML no tiene un formato válido.")
                            End If
                        End If

                        If reader.Name = "titulo" Then
                            ' Moves from the start tag to its child node, so Value holds the
                            ' element's text.
                            reader.Read()
                            campoNuevo.titulo = reader.Value
                            listaCamposEncontrados.Add(campoNuevo)
                        End If
                        If reader.Name = "parrafo" Then
                            reader.Read()
                            campoNuevo.parrafo = reader.Value
                            listaCamposEncontrados.Add(campoNuevo)
                        End If
                        If reader.Name = "pregunta" Then
                            Dim tipo As String = reader.GetAttribute("tipo")
                            ' The tipo value is compared case-insensitively against six names; at
                            ' most one flag becomes True, and an unknown tipo leaves all of them
                            ' False.
                            campoNuevo.esRespuestaBool = tipo.ToLower = "bool"
                            campoNuevo.esRespuestaFecha = tipo.ToLower = "fecha"
                            campoNuevo.esRespuestaInteger = tipo.ToLower = "numero"
                            campoNuevo.esRespuestaTexto = tipo.ToLower = "texto"
                            campoNuevo.esRespuestaMultiple = tipo.ToLower = "seleccionsimple"
                            campoNuevo.esRespuestaMultipleNoExclusiva = tipo.ToLower = "seleccionmultiple"

                            ' Moves to the first texto descendant, then into its text node, which
                            ' holds the question wording.
                            reader.ReadToDescendant("texto")
                            reader.Read()
                            campoNuevo.pregunta = reader.Value


                            If (campoNuevo.esRespuestaMultiple Or campoNuevo.esRespuestaMultipleNoExclusiva) Then
                                reader.ReadToFollowing("multiple")
                                reader.ReadToDescendant("item")
                                Dim listaItem As List(Of String) = New List(Of String)

                                ' Reads forward until the reader reaches a multiple tag, keeping
                                ' every text node met, so each item's text becomes one option.
                                While reader.Name <> "multiple"
                                    reader.Read()

                                    If reader.NodeType = XmlNodeType.Text Then
                                        listaItem.Add(reader.Value)
                                    End If
                                End While

                                If listaItem.Count > 0 Then
                                    ' Options are joined with $$, so items Si and No give Si$$No;
                                    ' with no items the field is left unset.
                                    campoNuevo.respuestaMultipleStr = String.Join("$$", listaItem)
                                End If
                            End If

                            listaCamposEncontrados.Add(campoNuevo)
                        End If
                End Select
            End While

            ' Assigning to the function name sets the return value; the Using block then closes
            ' the reader.
            parseXMLToObj = listaCamposEncontrados
        End Using
    End Function

End Class
