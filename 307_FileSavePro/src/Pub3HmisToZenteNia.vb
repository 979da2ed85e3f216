Imports System.Data.SqlClient
''' <summary>
''' Every field is shared across the whole program and starts as Nothing, so assign before use.
''' </summary>
Module Pub3HmisToZenteNia
    Public cnQuatatix As SqlConnection  '//连接
    Public AllKyDb As DataTable '//所有库总表
    Public WenZgDb As DataTable  '//文字库
    Public FieldDb As DataTable  '//字段库
    Public GuanlDb As DataTable  '//关联库
    Public TreeM As TreeView   '//方法树
    Public ListV As ListBox   '//指定语句中的指定参数列表
    Public LabPH As Label    '//提示
    ''' <summary>
    ''' Starts as False until some code sets it.
    ''' </summary>
    Public isErr As Boolean   '//是否有错误
    Public fsDir As ClsMode.Cls_FilesDirInfo  '//目录信息
    Public gSysP As ClsMode.Cls_GetSysPara  '//配置参数
    Public zdPath As String   '//指定路径常量
End Module
