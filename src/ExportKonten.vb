' Carries account mappings from a typed table to an XML file and back. mmks_GetFromTable copies
' each row that has a new account into KontoList, and mmks_Serialize writes the whole object as
' XML. mmks_Deserialize builds a fresh instance from such a file, and mmks_PutToTable then writes
' its list back onto the table rows by matching old_konto.
Imports System.IO
Imports System.Xml.Serialization
Imports DevExpress.Utils.Extensions

Public Class ExportKonten

    Public KontoList As New List(Of KontoItem)

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create the instance when
    ''' reading.
    ''' </summary>
    Sub New()

    End Sub

    Public Sub mmks_GetFromTable(toTable As WizKonten_DS.TableKontoDataTable)

        ' Rows whose new_konto is empty or whitespace are left out, so only mapped accounts are
        ' exported.
        Dim loQuery = From x In toTable
                  Where Not String.IsNullOrWhiteSpace(x.new_konto)
                  Select x.old_konto, x.new_konto, x.new_kontotext, x.new_konto_automatik, x.new_mwstproz


        ' Clearing first means a repeated call replaces the list instead of appending to it.
        KontoList.Clear()
        For Each x In loQuery
            Dim loItem As New KontoItem
            loItem.old_konto = x.old_konto
            loItem.new_konto = x.new_konto
            loItem.new_kontotext = x.new_kontotext
            loItem.new_konto_automatik = x.new_konto_automatik
            loItem.new_mwstproz = x.new_mwstproz
            KontoList.Add(loItem)
        Next
    End Sub
    Public Sub mmks_PutToTable(loTable As WizKonten_DS.TableKontoDataTable)

        ' Every row is blanked first, so a row without a matching list entry ends with an empty
        ' mapping rather than keeping its old values.
        loTable.ForEach(Sub(c)
                            c.new_konto = ""
                            c.new_kontotext = ""
                            c.new_konto_automatik = False
                            c.new_mwstproz = 0
                        End Sub)
        For Each x In KontoList
            Dim loQuery = From c In loTable Where c.old_konto = x.old_konto
            ' Only the first row with that old_konto gets the values, and a list entry with no
            ' matching row is ignored.
            If loQuery.Count > 0 Then
                With loQuery.First
                    .new_konto = x.new_konto
                    .new_kontotext = x.new_kontotext
                    .new_konto_automatik = x.new_konto_automatik
                    .new_mwstproz = x.new_mwstproz
                End With
            End If

        Next

    End Sub


    Public Sub mmks_Serialize(tcFile As String)

        Dim serializer As XmlSerializer = New XmlSerializer(Me.GetType())

        ' CreateText overwrites any existing file at that path.
        Using writer As StreamWriter = File.CreateText(tcFile)
            serializer.Serialize(writer, Me)
            writer.Flush()
            writer.Close()
        End Using

    End Sub

    Public Shared Function mmks_Deserialize(tcFile As String) As ExportKonten

        Dim serializer As XmlSerializer = New XmlSerializer(GetType(ExportKonten))
        Using reader As StreamReader = File.OpenText(tcFile)
            Dim loData As ExportKonten = CType(serializer.Deserialize(reader), ExportKonten)
            reader.Close()
            Return loData
        End Using


    End Function

    Public Class KontoItem
        Public new_konto As String = ""
        Public new_konto_automatik As Boolean = False
        Public new_kontotext As String = ""
        Public new_mwstproz As Decimal = 0
        Public old_konto As String = ""
    End Class

End Class
