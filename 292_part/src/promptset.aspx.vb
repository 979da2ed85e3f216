Imports System.Data
Imports System.Data.SqlClient

Partial Class PromptInfo_PromptSet
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Bound to Promint1 in both directions: Set_Value fills it from the loaded row and Set_Prompt
    ''' writes its value back.
    ''' </summary>
    Protected WithEvents TXZQ As System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents StDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents StTime As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents EndTime As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Shows a user's display name: Set_Value turns AdminUID into a name with P_CTo_CName, and
    ''' Set_Prompt turns the typed name back into a UID with P_CTo_UID.
    ''' </summary>
    Protected WithEvents text1 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Button2 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Stands for Promint2: a checked box saves 1 and an unchecked box saves 0; SPPone is the row
    ''' it reveals.
    ''' </summary>
    Protected WithEvents SMS As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Phone As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Span1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents SPPone As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents Des As System.Web.UI.HtmlControls.HtmlTextArea
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents Button6 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Response.Buffer = True
        ' These no-cache headers run on every request, postbacks included, because they come
        ' before the postback check.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        ' Loading only on the first request keeps the user's edits on postback; reloading here
        ' would overwrite them before Button1_Click reads the inputs.
        If Page.IsPostBack = True Then
            Exit Sub
        End If
        Call Set_Value()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Set_Prompt receives a Long, so the Id query value is converted implicitly; an Id of -1
        ' adds a record and any other number updates it.
        Call Set_Prompt(Request.QueryString("Id"))
        ' returnValue passes 'OK' back to the window that opened this dialog, and Response.End
        ' stops the rest of the page from rendering.
        Response.Write("<script>window.returnValue='OK';</script>")
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub

    Public Sub Set_Value()
        Dim PromptInfoset As New ZaltaTro.ClTo_P.Cls_PromptInfo
        Dim SDYDB As New GARRAVEXLibrary.GARRAVEX_Public
        With PromptInfoset
            .Action = "GET"
            ' The GET call still carries fixed start and end times; the values shown come from the
            ' returned row.
            .StartTime = "1999-1-1"
            .EndTime = "1999-1-1"
            .CID = Request.QueryString("CID")
            .ID = Request.QueryString("ID")
            .OperUID = SDYDB.UserUID
            .OperationUid = SDYDB.UserUID
            .Password = SDYDB.UserPsw()
            .AdminUID = SDYDB.UserUID
        End With
        Dim Mydataset As New DataTable
        Dim Valuedate As DateTime
        Dim tmpvalue As Integer
        Dim Phone As String
        Dim Name As String
        Dim txzqValue As String
        Dim Des As String
        With PromptInfoset

            Dim myconn As SqlConnection = SDYDB.U_GetSqlDBconn()
            Try
                Mydataset = .PromptInfo(myconn)
            Finally
                ' The Finally closes the connection even if PromptInfo throws.
                myconn.Close()
            End Try

            ' Every read uses Rows(0), so an empty result throws here.
            txzqValue = Mydataset.Rows(0)("Promint1")
            Me.TXZQ.Value = txzqValue

            Valuedate = Mydataset.Rows(0)("StartTime")
            Dim EndValuedate As DateTime
            EndValuedate = Mydataset.Rows(0)("EndTime")

            ' Date and time are split across two inputs each, and Set_Prompt joins them again with
            ' a space.
            Me.StDate.Value = Valuedate.ToShortDateString
            Me.EndDate.Value = EndValuedate.ToShortDateString()
            Me.StTime.Value = Valuedate.ToShortTimeString
            Me.EndTime.Value = EndValuedate.ToShortTimeString()

            tmpvalue = Mydataset.Rows(0)("Promint2")
            ' Values 1 and 9 both check the box and show the phone row. 0 unchecks it, and any
            ' other value leaves the box and row as the markup sets them.
            Select Case tmpvalue
                Case 0
                    Me.SMS.Checked = False
                Case 1
                    Me.SMS.Checked = True
                    Me.SPPone.Attributes.Add("style", "display=''")
                Case 9
                    Me.SMS.Checked = True
                    Me.SPPone.Attributes.Add("style", "display=''")
            End Select

            ' A DBNull phone is skipped, which leaves the input at its markup value.
            If Not IsDBNull(Mydataset.Rows(0)("PromCHR2")) Then
                Phone = Mydataset.Rows(0)("PromCHR2")
                Me.Phone.Value = Phone
            End If

            ' ToString turns a DBNull description into an empty string.
            Des = Mydataset.Rows(0)("Decription").ToString()
            Me.Des.Value = Des

            ' CInt fails if AdminUID is DBNull.
            Name = SDYDB.P_CTo_CName(CInt(Mydataset.Rows(0)("AdminUID")))
            Me.text1.Value = Name

        End With
    End Sub

    ''' <summary>
    ''' Builds the record from the form and saves it with ADD or UPDATE through the same PromptInfo
    ''' call that Set_Value uses.
    ''' </summary>
    Public Sub Set_Prompt(ByVal Id As Long)
        Dim PromptInfoset As New ZaltaTro.ClTo_P.Cls_PromptInfo
        Dim SDYDB As New GARRAVEXLibrary.GARRAVEX_Public
        If Id <> -1 Then
            PromptInfoset.Action = "UPDATE"
            PromptInfoset.ID = Id
        Else
            PromptInfoset.Action = "ADD"
        End If
        With PromptInfoset
            .CID = Request.QueryString("CID")
            .OperUID = SDYDB.UserUID
            .OperationUid = SDYDB.UserUID
            .Password = SDYDB.UserPsw()
            ' With no name entered, Response.End stops the request before anything is saved.
            If Me.text1.Value = "" Then
                Response.Write("<script>alert('没有提醒人');</script>")
                Response.End()
            End If
            If Me.SMS.Checked = True Then
                ' Only 1 is saved, so a record loaded with 9 is stored as 1 if it is saved with
                ' the box checked.
                .Promint2 = 1
            Else
                .Promint2 = 0
            End If
            .PromCHR2 = Me.Phone.Value
            .AdminUID = SDYDB.P_CTo_UID(Me.text1.Value)
            .Decription = Me.Des.Value
            ' Date and time text are joined with a space and parsed by CDate; text that cannot be
            ' parsed throws.
            .StartTime = CDate(Me.StDate.Value + Chr(32) + Me.StTime.Value)
            .EndTime = CDate(Me.EndDate.Value + Chr(32) + Me.EndTime.Value)
            .Promint1 = Me.TXZQ.Value
            Dim myconn As SqlConnection = SDYDB.U_GetSqlDBconn()
            Try
                .PromptInfo(myconn)
            Finally
                myconn.Close()
            End Try
        End With
    End Sub

End Class
