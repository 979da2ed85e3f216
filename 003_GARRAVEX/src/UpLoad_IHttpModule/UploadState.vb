Imports System
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl


Namespace UpLoad_IHttpModule

''' <summary>
''' Enum containing possible upload states.
''' </summary>
Public Enum UploadState
    ''' <summary>
    ''' ReceivingData is the first member, so an unset UploadState equals ReceivingData.
    ''' </summary>
    ReceivingData
    Complete
    [Error]
End Enum

End Namespace
