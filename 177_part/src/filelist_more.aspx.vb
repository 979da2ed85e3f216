Partial Class FileList_FileList_More
    Inherits System.Web.UI.Page
End Class
