Imports System.Xml

Namespace GARRAVEX.DbFun
    ''' <summary>
    ''' A list of named values kept in one text column (the Tel of a mail, the Login of a link): New
    ''' reads the text WiteTo wrote; names are matched without regard to case. With a key, the text
    ''' is DES-coded (DES.vb).
    ''' </summary>
    Public Class ArrayValue
        Implements Global.System.Collections.IEnumerable

        Public Class Value
            Public Name As String
            Public Text As String
        End Class

        Private ReadOnly items As New Global.System.Collections.Generic.List(Of Value)

        Public Sub New(ByVal text As String)
            If text Is Nothing OrElse text.Trim() = "" Then Return
            Dim doc As New XmlDocument
            Try
                doc.LoadXml(text)
            Catch ex As XmlException
                Return
            End Try
            For Each node As XmlElement In doc.DocumentElement.SelectNodes("Value")
                Add(node.GetAttribute("Name"), node.InnerText)
            Next
        End Sub

        Public Sub New(ByVal text As String, ByVal key As String)
            Me.New(Global.DES.DecryptDES(text, key))
        End Sub

        Private Function Find(ByVal name As String) As Value
            For Each v As Value In items
                If String.Equals(v.Name, name, Global.System.StringComparison.OrdinalIgnoreCase) Then Return v
            Next
            Return Nothing
        End Function

        ''' <summary>Sets the value of a name, adding the name where it is new.</summary>
        Public Sub Add(ByVal name As String, ByVal text As String)
            Dim v As Value = Find(name)
            If v Is Nothing Then
                v = New Value
                v.Name = name
                items.Add(v)
            End If
            v.Text = text
        End Sub

        ''' <summary>The value of a name; "" where it is not there.</summary>
        Public Function MyItem(ByVal name As String) As String
            Dim v As Value = Find(name)
            Return If(v Is Nothing, "", v.Text)
        End Function

        Default Public Property Item(ByVal name As String) As String
            Get
                Return MyItem(name)
            End Get
            Set(ByVal value As String)
                Add(name, value)
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As String
            Get
                Return items(index).Text
            End Get
        End Property

        Public Function WiteTo() As String
            Dim doc As New XmlDocument
            doc.AppendChild(doc.CreateElement("Values"))
            For Each v As Value In items
                Dim node As XmlElement = doc.CreateElement("Value")
                node.SetAttribute("Name", v.Name)
                node.InnerText = v.Text
                doc.DocumentElement.AppendChild(node)
            Next
            Return doc.OuterXml
        End Function

        Public Function WiteTo(ByVal key As String) As String
            Return Global.DES.EncryptDES(WiteTo(), key)
        End Function

        Public Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The State that Cls_MoveCatalog sends for a move (as the move pages send it).</summary>
    Public Enum EM_CA_MOVE As Short
        CA_MOVE = 9
    End Enum
End Namespace
