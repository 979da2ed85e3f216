' Turns rows of member records into a sorted table of display-ready HTML fragments and binds it to
' a DataList. The caller assigns idv, and optionally ShowHeader and ShowCHK. The idv setter does
' all the row shaping at assignment time and stores the resulting view. Page_Load then copies the
' header flag and the stored view into the DataList and binds it.
Imports System.Data

Public Class Control_Userlist
    Inherits System.Web.UI.UserControl
    Protected WithEvents Datalist1 As System.Web.UI.WebControls.DataList
    Protected clspub As ClsPub
    ''' <summary>
    ''' Holds the view built by the idv setter, not the collection that was passed in.
    ''' </summary>
    Protected _idv As ICollection

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''绑定分页数据
    Public Property idv() As ICollection
        Get
            Return _idv
        End Get
        Set(ByVal value As ICollection)
            ' Each item in a non-null collection must be a DataRowView that has CNAME, GZDW, DRZW,
            ' SZBM, YDDH, UID and MEMTYPE columns.
            If Not value Is Nothing Then
                Dim objPub As New ClsPub
                Dim _dt As New DataTable
                _dt.Columns.Add(New DataColumn("Column1", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("Column2", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("CNAME", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("GZDW", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("DRZW", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("SZBM", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("YDDH", Type.GetType("System.String")))
                _dt.Columns.Add(New DataColumn("UID", Type.GetType("System.Int32")))

                _dt.Columns.Add(New DataColumn("MEMTYPE", Type.GetType("System.Int16")))
                _dt.Columns.Add(New DataColumn("IMG", Type.GetType("System.String")))
                For Each dvr As DataRowView In value
                    Dim _dr As DataRow = _dt.NewRow
                    ' Text fields fall back to an empty string and numeric fields fall back to 0,
                    ' so the later CStr and CType conversions work on filled row values.
                    _dr("CNAME") = objPub.TrimNullEmpty(dvr("CNAME"), "")
                    _dr("GZDW") = objPub.TrimNullEmpty(dvr("GZDW"), "")
                    _dr("DRZW") = objPub.TrimNullEmpty(dvr("DRZW"), "")
                    _dr("SZBM") = objPub.TrimNullEmpty(dvr("SZBM"), "")
                    _dr("YDDH") = objPub.TrimNullEmpty(dvr("YDDH"), "")
                    _dr("UID") = objPub.TrimNullEmpty(dvr("UID"), 0)
                    _dr("MEMTYPE") = objPub.TrimNullEmpty(dvr("MEMTYPE"), 0)
                    ' Values are HTML-encoded before being wrapped in div tags, so the stored data
                    ' shows as text and not as markup.
                    _dr("Column1") = objPub.TrimNullEmpty(Server.HtmlEncode(CStr(_dr("CNAME"))), "<div>", "</div>") & objPub.TrimNullEmpty(Server.HtmlEncode(CStr(_dr("YDDH"))), "<div>", "</div>")
                    _dr("Column2") = objPub.TrimNullEmpty(Server.HtmlEncode(CStr(_dr("SZBM"))), "<div>", "</div>") & objPub.TrimNullEmpty(Server.HtmlEncode(CStr(_dr("DRZW"))), "<div>", "</div>")
                    ' A MEMTYPE of 0 selects Author_OK.gif, and any other value, such as 1 or 2,
                    ' selects Author_OK2.gif.
                    _dr("IMG") = IIf(CType(_dr("MEMTYPE"), Integer) = 0, "<img src='images/Author_OK.gif'/>&nbsp;", "<img src='images/Author_OK2.gif'/>&nbsp;")
                    _dt.Rows.Add(_dr)
                Next
                ' Each sort column defaults to ascending. Rows are grouped by GZDW, then SZBM,
                ' then CNAME, so two people in the same GZDW and SZBM appear in name order.
                Dim dv As New DataView(_dt, "", "GZDW,SZBM,CNAME asc", DataViewRowState.CurrentRows)
                _idv = dv
            Else
                ' A null value binds an empty view and forces the header on, so the list still
                ' shows its header with no rows.
                _idv = New DataView(New DataTable)
                Me.ShowHeader = True
            End If
        End Set
    End Property
    Protected _showheader As Boolean
    Public Property ShowHeader() As Boolean
        Get
            Return _showheader
        End Get
        Set(ByVal value As Boolean)
            _showheader = value
        End Set
    End Property
    ''' <summary>
    ''' ShowCHK keeps this inline style in step: it is empty when the checkbox is shown and
    ''' "display:none" when it is hidden.
    ''' </summary>
    Public _sChK As String
    Public _showCHK As Boolean
    Public Property ShowCHK() As Boolean
        Get
            Return _showCHK
        End Get
        Set(ByVal value As Boolean)
            _showCHK = value
            If Not value Then
                _sChK = "display:none"
            Else
                _sChK = ""
            End If
        End Set
    End Property

    Protected _tbjs As String
    Public Property TBJS() As String
        Get
            Return _tbjs
        End Get
        Set(ByVal value As String)
            _tbjs = value
        End Set
    End Property
    Protected _mode As Byte
    Public WriteOnly Property Mode() As Byte
        Set(ByVal value As Byte)
            _mode = value
        End Set
    End Property
    ''' <summary>
    ''' Binding happens only here, so idv and ShowHeader must be set before this control's Load
    ''' event. Changes made after Load do not reach the DataList.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Datalist1.ShowHeader = ShowHeader
        Datalist1.DataSource = idv
        Datalist1.DataBind()
    End Sub
End Class
