' On page load, fills an ArrayValue with name/text pairs, writes the string WiteTo returns,
' rebuilds a second ArrayValue from that string, then writes each pair and several indexer reads
' and writes to the response.
Partial Public Class Text_Default4
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ty As New GARRAVEX.DbFun.ArrayValue("")
        ty.Add("Subject", "题目")
        ty.Add("Suffix", "类型")
        ty.Add("size", "大小")
        ty.Add("中文列名", "测试中文英文混合dsadasddsad")
        ' Both name and text hold &, = and brackets, so the loop below shows how such characters
        ' come back after rebuilding.
        ty.Add("测试特殊符号&34das=$&^*(*1", "()&^$%&*^*(&")

        Dim tmp As String = ty.WiteTo
        Response.Write(tmp & "<hr>")

        Dim t As New GARRAVEX.DbFun.ArrayValue(tmp)
        For Each P As GARRAVEX.DbFun.ArrayValue.Value In t
            Response.Write("名:" & P.Name & "<br>值:" & P.Text & "<hr>")
        Next
        ' Pairs were added as "Subject", so this lookup uses a different case.
        Response.Write(t("subject"))
        t("subject") = "FFFFFFF"
        Response.Write(t("subject"))

        ' "DDDDDD" was never added, so this read and the assignment act on an absent name.
        Response.Write(t("DDDDDD"))
        t("DDDDDD") = "jjjjjjj"
        Response.Write(t("DDDDDD"))


        Response.Write(t(0))

        Dim te As New GARRAVEX.System.GetQuatatix_Sys
    End Sub
End Class
