Imports System.Drawing
Imports System.IO
Imports System.Web

Namespace GARRAVEX.UserFace
''' <summary>
''' The user's face pictures, written from 130's ExchangeZW (建立缩略个人照片): the photo of his
''' info box (its extra 1, which ExchangeZW's Files_Pic replaces) made into a thumbnail of
''' Ixreren.UserFace's sizes under the site's User/face.
''' </summary>
Public Class UserFace
    Inherits Ixreren.UserFace
    Public Enum FaceSize
        Big
        Small
    End Enum
    ''' <summary>The thumbnail's virtual path (made from the photo), empty when the box has no photo or it is no picture.</summary>
    Public Function GetFacePath(ByVal UserUID As Integer, ByVal Size As FaceSize) As String
        Dim Side As Integer = IIf(Size = FaceSize.Big, 150, 50)
        Dim Name As String = "User/face/UF" & UserUID & "_" & Side & "X" & Side & ".jpeg"
        Dim Conn As New GARRAVEX.UserConn.UserConn
        Dim cn As SqlClient.SqlConnection = Conn.GetSqlDBconn()
        Try
            Dim Reg As New ZaltaTro.ClTo_G.Cls_GetRegUser
            Reg.OperationUid = UserUID
            Reg.Password = Conn.UserPsw
            Dim dt As DataTable = Reg.GetRegUser(cn)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""
            dt = New ClsPub().getFileInfo(cn, UserUID, Conn.UserPsw, "Files_Ext", CLng(dt.Rows(0)("CID")), 1)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""
            Dim Physical As String = Path.Combine(HttpContext.Current.Request.PhysicalApplicationPath, Name)
            Directory.CreateDirectory(Path.GetDirectoryName(Physical))
            Using Img As Image = Image.FromStream(New MemoryStream(CType(dt.Rows(0)("ConTent"), Byte())))
                GetThumbImg(Img, Side, Side, Physical)
            End Using
        Catch ex As ArgumentException
            Return ""
        Finally
            cn.Close()
        End Try
        Return Name
    End Function
End Class
End Namespace
