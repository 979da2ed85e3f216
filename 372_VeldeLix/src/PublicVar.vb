' Application-wide state shared by every module: the current server and database, the app path,
' the forms and image list, a 100-slot popup menu array, and helper class instances created when
' the module loads.
Imports BraneRa.ClassTo_M
Imports BraneRa.ClassTo_G
Imports BraneRa.ClassTo_O
Imports System.Data.SqlClient
Imports BraneRa.ClassTo_C
Public Module PublicVar
    Public curSV, curDB, AppPath, m_sCurNetStr As String
    Public Rember As Integer
    Public Cyctp As String = ""
    Public tPopupBut(99) As ToolStripMenuItem, MenuR As New Cls_MenuRight, frmToPo As FormToPo, ImgL16 As ImageList
    Public cGPath As New Cls_GetPath, cGR As New Cls_GetRight, frmWait As New FormWait, cOrgCa As New Cls_GetOrgCategory
    Public cOpenCa As New Cls_OpenCategory, PWorker As PanelWorker, cGetCa As New Cls_GetCatalog, iToolTip As ToolTip, cGetFL As New Cls_GetFileList
    Public newCnn As New Cls_ConnectDb, hcnn As SqlConnection
End Module
