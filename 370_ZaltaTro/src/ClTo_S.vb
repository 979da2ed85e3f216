''' <summary>
''' Wraps stored-procedure calls as one class per procedure: the properties hold the arguments, and
''' the class's method calls cmmStar with the connection and the procedure name, adds one typed
''' parameter per property to cmmdata, then passes the function's own return variable to cmmEnd with
''' 1 and 0. A caller fills the properties and then calls the method. Cls_SL_KQWorkTInfo holds
''' shared work-time fields and a protected helper that adds them, and its two subclasses call that
''' helper between cmmStar and their own parameters. Results are DataTable, Integer or
''' StringBuilder, depending on the declared return type. Cls_SaveFile2DB instead opens a file and
''' passes the stream to rsToBin.
''' </summary>
Public Module ClTo_S
    ''' <summary>
    ''' Adds no SQL parameters itself; it passes m_iCID and OperationUid, which are not declared
    ''' here and so come from ClsAcNec, along with its own TableName and Suffix.
    ''' </summary>
    Public Class Cls_SaveFile2DB
        Inherits ClsAcNec
        Public Property TableName As String
        Public Property Batch As Int16
        Public Property FileName As String
        Public Property Suffix As String
        Public Sub SaveFile2DB(ByVal cnndata As SqlClient.SqlConnection)
            ' FileInfo resolves a relative FileName against the current directory; Nothing or an
            ' empty string throws here, before any database work starts.
            Dim f As IO.FileInfo = New IO.FileInfo(FileName)
            ' FileMode.Open requires the file to exist already and throws FileNotFoundException
            ' otherwise, and Read access means the file is never modified.
            Dim fs As IO.FileStream = f.Open(IO.FileMode.Open, IO.FileAccess.Read)
            ' The stream is just opened, so it is at position zero when it reaches rsToBin; the
            ' last two arguments are the same for every call, an empty string and 0.
            rsToBin(fs, m_iCID, OperationUid, Suffix, TableName, cnndata, "", 0)
        End Sub
    End Class
    ''' <summary>
    ''' 访问表table:SaveFileTemplate
    ''' </summary>
    Public Class Cls_SaveFileTemplate
        Inherits ClsAcNew
        Public Property Suffix As String
        Public Property Size As Integer
        ''' <summary>
        ''' Inside a VB function, its bare name refers to the implicit return variable, not to a
        ''' recursive call. The Integer result is whatever cmmEnd leaves in that variable, and it
        ''' stays 0 if nothing is stored there.
        ''' </summary>
        Public Function SaveFileTemplate(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "SaveFileTemplate")
            ' The VarChar parameter has no size, so SqlClient infers it from the value, and a
            ' Suffix of "pdf" gives size 3. A Suffix of Nothing leaves Value null, which SqlClient
            ' treats as an omitted argument rather than as DBNull.
            cmmdata.Parameters.Add("@Suffix", SqlDbType.VarChar).Value = Suffix
            cmmdata.Parameters.Add("@Size", SqlDbType.Int).Value = Size
            cmmEnd(SaveFileTemplate, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 访问表table:SaveToProcessModel
    ''' </summary>
    Public Class Cls_SaveToProcessModel
        Inherits ClsAcNew
        Public Property MailID As Long
        Public Property Subject As String
        Public Property Tag As String
        Public Property UID As Integer
        Public Property Sequence As Int16
        Public Property PMUID As Integer
        Public Property Desc As String
        ''' <summary>
        ''' The DataTable returned is whatever cmmEnd stores in the return variable, and it is
        ''' Nothing if cmmEnd leaves it unset.
        ''' </summary>
        Public Function SaveToProcessModel(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SaveToProcessModel")
            With cmmdata.Parameters
                ' MailID is a Long and BigInt is also 64-bit, so every value of the property fits.
                .Add("@MailID", SqlDbType.BigInt).Value = MailID
                .Add("@Subject", SqlDbType.VarChar).Value = Subject
                .Add("@Tag", SqlDbType.VarChar).Value = Tag
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@Sequence", SqlDbType.SmallInt).Value = Sequence
                .Add("@PMUID", SqlDbType.Int).Value = PMUID
                .Add("@Desc", SqlDbType.VarChar).Value = Desc
            End With
            cmmEnd(SaveToProcessModel, 1, 0)
        End Function
    End Class
    Public Class Cls_SL_KQDataInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property InorOut As Int16
        Public Property ID As Long
        Public Property UID As Integer
        Public Property Mac As String
        Public Property WorkDate1 As Date
        Public Property WorkDate2 As Date
        Public Property CheckTime As Date
        Public Property Whour As Single
        Public Property Description As String
        Public Function SL_KQDataInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQDataInfo")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                ' InorOut is an Int16, but a TinyInt holds only 0 to 255. A negative value or one
                ' above 255 therefore fails when the command runs, not when it is assigned here.
                .Add("@InorOut", SqlDbType.TinyInt).Value = InorOut
                .Add("@ID", SqlDbType.BigInt).Value = ID
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@Mac", SqlDbType.VarChar).Value = Mac
                ' An unset Date property holds Date.MinValue, which is below the smallest value
                ' SqlDbType.DateTime accepts. WorkDate1, WorkDate2 and CheckTime each need a real
                ' value before the call.
                .Add("@WorkDate1", SqlDbType.DateTime).Value = WorkDate1
                .Add("@WorkDate2", SqlDbType.DateTime).Value = WorkDate2
                .Add("@CheckTime", SqlDbType.DateTime).Value = CheckTime
                ' Whour is a Single and Float is double precision, so the value is widened. For
                ' example, 7.5 arrives exactly as 7.5, but 0.1 arrives as about 0.100000001490116
                ' because a Single cannot hold 0.1 exactly.
                .Add("@Whour", SqlDbType.Float).Value = Whour
                .Add("@Description", SqlDbType.VarChar).Value = Description
            End With
            cmmEnd(SL_KQDataInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Derives from ClsAcNex, as do Cls_QuatatixFWbh, Cls_QuatatixRockey and Cls_sp_decrypt. The
    ''' other procedure classes here derive from ClsAcNew, directly or through Cls_SL_KQWorkTInfo,
    ''' apart from Cls_SaveFile2DB.
    ''' </summary>
    Public Class Cls_SL_KQGetJia
        Inherits ClsAcNex
        Public Property Category As Int16
        Public Function SL_KQGetJia(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQGetJia")
            cmmdata.Parameters.Add("@Category", SqlDbType.TinyInt).Value = Category
            ' This and QuatatixFWbh are the only calls here that pass a fourth argument, 999, to
            ' cmmEnd.
            cmmEnd(SL_KQGetJia, 1, 0, 999)
        End Function
    End Class
    Public Class Cls_SL_KQLeaveInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property ID As Long
        Public Property UID As Integer
        Public Property WName As String
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property WHour As Single
        Public Property Category As Int16
        Public Property Description As String
        Public Property PlanNo As Integer
        Public Function SL_KQLeaveInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQLeaveInfo")
            With cmmdata.Parameters
                ' The procedure name is the same whatever Operation holds, so one class serves
                ' every operation value, and the procedure receives that choice as text.
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                .Add("@ID", SqlDbType.BigInt).Value = ID
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@WName", SqlDbType.VarChar).Value = WName
                .Add("@StartTime", SqlDbType.DateTime).Value = StartTime
                .Add("@EndTime", SqlDbType.DateTime).Value = EndTime
                .Add("@WHour", SqlDbType.Float).Value = WHour
                ' Category goes out as a TinyInt, so only 0 to 255 passes, even though the Int16
                ' property can hold negatives.
                .Add("@Category", SqlDbType.TinyInt).Value = Category
                .Add("@Description", SqlDbType.VarChar).Value = Description
                .Add("@PlanNo", SqlDbType.Int).Value = PlanNo
            End With
            cmmEnd(SL_KQLeaveInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 过程SL_KQRank
    ''' </summary>
    Public Class Cls_SL_KQRank
        Inherits ClsAcNew
        Public Property XML As Int16
        Public Function SL_KQRank(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQRank")
            ' XML is an ordinary Int16 sent as SmallInt, not XML data; both types are 16-bit
            ' signed, so every value of the property fits.
            cmmdata.Parameters.Add("@XML", SqlDbType.SmallInt).Value = XML
            cmmEnd(SL_KQRank, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 过程SL_KQTravelInfo
    ''' </summary>
    Public Class Cls_SL_KQTravelInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property ID As Long
        Public Property UID As Integer
        Public Property Subject As String
        Public Property PlanNo As Integer
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property Whour As Single
        Public Property RestDays As Int16
        Public Property IsCheck As Int16
        Public Function SL_KQTravelInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQTravelInfo")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                .Add("@ID", SqlDbType.BigInt).Value = ID
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@Subject", SqlDbType.VarChar).Value = Subject
                .Add("@PlanNo", SqlDbType.Int).Value = PlanNo
                .Add("@StartTime", SqlDbType.DateTime).Value = StartTime
                .Add("@EndTime", SqlDbType.DateTime).Value = EndTime
                .Add("@Whour", SqlDbType.Float).Value = Whour
                ' RestDays and IsCheck are sent as TinyInt, so each must stay within 0 to 255.
                .Add("@RestDays", SqlDbType.TinyInt).Value = RestDays
                .Add("@IsCheck", SqlDbType.TinyInt).Value = IsCheck
            End With
            cmmEnd(SL_KQTravelInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' table of SL_KQUpdateInfo
    ''' </summary>
    Public Class Cls_SL_KQUpdateInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property ID As Long
        Public Property UID As Integer
        Public Property Createtime As Date
        Public Property WorkDate As Date
        Public Property InorOut As Int16
        Public Property CheckTime As Date
        Public Property Whour As Single
        Public Property PlanHour As Single
        Public Property OHour As Single
        Public Property VHour As Single
        Public Property Description As String
        Public Function SL_KQUpdateInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQUpdateInfo")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                .Add("@ID", SqlDbType.BigInt).Value = ID
                .Add("@UID", SqlDbType.Int).Value = UID
                ' None of Createtime, WorkDate or CheckTime has a default here, so each must be
                ' assigned, or Date.MinValue reaches a DateTime parameter.
                .Add("@Createtime", SqlDbType.DateTime).Value = Createtime
                .Add("@WorkDate", SqlDbType.DateTime).Value = WorkDate
                .Add("@InorOut", SqlDbType.TinyInt).Value = InorOut
                .Add("@CheckTime", SqlDbType.DateTime).Value = CheckTime
                .Add("@Whour", SqlDbType.Float).Value = Whour
                .Add("@PlanHour", SqlDbType.Float).Value = PlanHour
                .Add("@OHour", SqlDbType.Float).Value = OHour
                .Add("@Vhour", SqlDbType.Float).Value = VHour
                .Add("@Description", SqlDbType.VarChar).Value = Description
            End With
            cmmEnd(SL_KQUpdateInfo, 1, 0)
        End Function
    End Class
    Public Class Cls_SL_KQUserInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property UID As Integer
        Public Property WorkerID As String
        Public Property CkAdmin As Int16
        Public Property GP As Integer
        Public Property Mac As String
        Public Property WorkType As Int16
        ''' <summary>
        ''' The initializer runs at construction, so an instance that is built and used later still
        ''' carries its creation time unless RuZhiShiJian is assigned.
        ''' </summary>
        Public Property RuZhiShiJian As Date = Now
        Public Property NianJia As Int16

        Public Function SL_KQUserInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQUserInfo")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@WorkerID", SqlDbType.VarChar).Value = WorkerID
                ' IIf evaluates both branches and returns Object. A CkAdmin of 0 becomes DBNull
                ' (SQL NULL), while 1 goes through as 1, so this procedure never receives an
                ' explicit 0 for @CkAdmin.
                .Add("@CkAdmin", SqlDbType.TinyInt).Value = IIf(CkAdmin = 0, System.DBNull.Value, CkAdmin)
                .Add("@GP", SqlDbType.Int).Value = GP
                .Add("@Mac", SqlDbType.VarChar).Value = Mac
                .Add("@WorkType", SqlDbType.TinyInt).Value = WorkType
                ' The parameter is VarChar but the value is a Date, so the procedure receives a
                ' text form of the date and time, not a DateTime, and its exact form depends on
                ' how the value is converted to a string.
                .Add("@RuZhiShiJian", SqlDbType.VarChar).Value = RuZhiShiJian
                .Add("@NianJia", SqlDbType.TinyInt).Value = NianJia
            End With
            cmmEnd(SL_KQUserInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' Has no public method and never calls cmmStar. It only supplies the shared properties and the
    ''' protected helper below to its subclasses.
    ''' </summary>
    Public Class Cls_SL_KQWorkTInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property ID As Long
        Public Property UID As Integer
        Public Property WName As String
        Public Property StartY As Int16
        Public Property EndY As Int16
        Public Property Part As Int16
        Public Property StartTime1 As Date
        Public Property EndTime1 As Date
        Public Property StartTime2 As Date
        Public Property EndTime2 As Date
        Public Property StartTime3 As Date
        Public Property EndTime3 As Date
        Public Property StartTime4 As Date
        Public Property EndTime4 As Date
        Public Property Whour As Single
        Public Property Description As String
        '私有变量Operation，ID、UID、WName、StartY、EndY、Part、StartTime1、
        'EndTime1、StartTime2、EndTime2、StartTime3、EndTime3、StartTime4、
        'EndTime4、Whour、Description,可能Cls_SL_KQWorkTimeInfo会用到
        Protected Sub SL_KQWorkTInfo()
            ' Adds seventeen parameters to cmmdata as it currently stands. The caller must already
            ' have called cmmStar, as both subclasses do, and must then add its own parameters and
            ' call cmmEnd.
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                .Add("@ID", SqlDbType.BigInt).Value = ID
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@WName", SqlDbType.VarChar).Value = WName
                ' StartY, EndY and Part are Int16 values sent as TinyInt, limited to 0 to 255.
                ' Each of the eight StartTime/EndTime fields needs an assigned Date, because
                ' DateTime rejects Date.MinValue.
                .Add("@StartY", SqlDbType.TinyInt).Value = StartY
                .Add("@EndY", SqlDbType.TinyInt).Value = EndY
                .Add("@Part", SqlDbType.TinyInt).Value = Part
                .Add("@StartTime1", SqlDbType.DateTime).Value = StartTime1
                .Add("@EndTime1", SqlDbType.DateTime).Value = EndTime1
                .Add("@StartTime2", SqlDbType.DateTime).Value = StartTime2
                .Add("@EndTime2", SqlDbType.DateTime).Value = EndTime2
                .Add("@StartTime3", SqlDbType.DateTime).Value = StartTime3
                .Add("@EndTime3", SqlDbType.DateTime).Value = EndTime3
                .Add("@StartTime4", SqlDbType.DateTime).Value = StartTime4
                .Add("@EndTime4", SqlDbType.DateTime).Value = EndTime4
                .Add("@Whour", SqlDbType.Float).Value = Whour
                .Add("@Description", SqlDbType.VarChar).Value = Description
            End With
        End Sub
    End Class
    Public Class Cls_SL_KQWorkTimeInfo
        Inherits Cls_SL_KQWorkTInfo
        Public Property KQType As Int16
        Public Property PlanNo As Integer
        Public Property WorkDate As Date
        Public Property PlanHour As Single
        Public Property OHour As Single
        Public Property VHour As Single
        Public Property IsCheck As Int16
        Public Function SL_KQWorkTimeInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQWorkTimeInfo")
            ' Must come after cmmStar and before cmmEnd. Called later, the helper would add its
            ' parameters only after cmmEnd had already run for this procedure.
            SL_KQWorkTInfo()
            With cmmdata.Parameters
                .Add("@KQType", SqlDbType.TinyInt).Value = KQType
                .Add("@PlanNo", SqlDbType.Int).Value = PlanNo
                .Add("@WorkDate", SqlDbType.DateTime).Value = WorkDate
                ' PlanHour, OHour and VHour are widened from Single to Float in the same way as
                ' Whour.
                .Add("@PlanHour", SqlDbType.Float).Value = PlanHour
                .Add("@OHour", SqlDbType.Float).Value = OHour
                .Add("@VHour", SqlDbType.Float).Value = VHour
                .Add("@IsCheck", SqlDbType.TinyInt).Value = IsCheck
            End With
            cmmEnd(SL_KQWorkTimeInfo, 1, 0)
        End Function
    End Class
    Public Class Cls_SL_KQWorkTypeInfo
        Inherits Cls_SL_KQWorkTInfo
        Public Property WWeek As Int16
        Public Function SL_KQWorkTypeInfo(ByVal cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SL_KQWorkTypeInfo")
            ' Keeps the same order as Cls_SL_KQWorkTimeInfo: cmmStar, then the shared parameters,
            ' then @WWeek, then cmmEnd.
            SL_KQWorkTInfo()
            cmmdata.Parameters.Add("@WWeek", SqlDbType.TinyInt).Value = WWeek
            cmmEnd(SL_KQWorkTypeInfo, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 过程SLUserSheQuInfo
    ''' </summary>
    Public Class Cls_SLUserSheQuInfo
        Inherits ClsAcNew
        Public Property Operation As String
        Public Property UID As Integer
        Public Property SheQuID As Integer
        ''' <summary>
        ''' Because cnndata is ByRef, an assignment to it would replace the caller's variable; this
        ''' method itself only hands it to cmmStar.
        ''' </summary>
        Public Function SLUserSheQuInfo(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SLUserSheQuInfo")
            With cmmdata.Parameters
                .Add("@Operation", SqlDbType.VarChar).Value = Operation
                .Add("@UID", SqlDbType.Int).Value = UID
                .Add("@SheQuID", SqlDbType.Int).Value = SheQuID
            End With
            cmmEnd(SLUserSheQuInfo, 1, 0)
        End Function
    End Class
    Public Class Cls_QuatatixFWbh
        Inherits ClsAcNex
        Public Property UserName As String
        Public Property Password As String
        Public Property Bz As String
        Public Property YearNo As Integer
        Public Property Wjz As String
        Public Property Bh As Integer
        Public Function QuatatixFWbh(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "QuatatixFWbh")
            With cmmdata.Parameters
                .Add("@UserName", SqlDbType.VarChar).Value = UserName
                ' The Password property is sent under the name @Pslwd. Renaming the property
                ' leaves the call unchanged, but editing this string changes the parameter name
                ' the procedure receives.
                .Add("@Pslwd", SqlDbType.VarChar).Value = Password
                .Add("@Bz", SqlDbType.VarChar).Value = Bz
                .Add("@YearNo", SqlDbType.Int).Value = YearNo
                .Add("@Wjz", SqlDbType.VarChar).Value = Wjz
                .Add("@Bh", SqlDbType.Int).Value = Bh
            End With
            cmmEnd(QuatatixFWbh, 1, 0, 999)
        End Function
    End Class
    Public Class Cls_QuatatixRockey
        Inherits ClsAcNex
        Public Property Path As String
        ''' <summary>
        ''' Returns an Integer in the same way as SaveFileTemplate: whatever cmmEnd leaves in the
        ''' return variable, or 0 if it leaves nothing.
        ''' </summary>
        Public Function QuatatixRockey(ByRef cnndata As SqlClient.SqlConnection) As Integer
            cmmStar(cnndata, "QuatatixRockey")
            ' The Path property travels under the parameter name @RPath, not @Path.
            cmmdata.Parameters.Add("@RPath", SqlDbType.VarChar).Value = Path
            cmmEnd(QuatatixRockey, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 过程SMSreceive
    ''' </summary>
    Public Class Cls_SMSreceive
        Inherits ClsAcNew
        Public Property ID As Integer
        Public Property Mphone As String
        Public Property Subject As String
        Public Property ToName As String
        Public Function SMSreceive(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SMSreceive")
            With cmmdata.Parameters
                ' ID here is an Integer sent as Int, unlike the Long/BigInt IDs of the attendance
                ' classes above, so values beyond the 32-bit range cannot be expressed.
                .Add("@ID", SqlDbType.Int).Value = ID
                .Add("@Mphone", SqlDbType.VarChar).Value = Mphone
                .Add("@Subject", SqlDbType.VarChar).Value = Subject
                .Add("@ToName", SqlDbType.VarChar).Value = ToName
            End With
            cmmEnd(SMSreceive, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 过程SMSsendGet
    ''' </summary>
    Public Class Cls_SMSsendGet
        Inherits ClsAcNew
        Public Property Status As Int16
        Public Function SMSsendGet(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SMSsendGet")
            ' Status is SmallInt here and in Cls_SMSsendOK, matching the 16-bit range of the Int16
            ' property, so every value fits.
            cmmdata.Parameters.Add("@Status", SqlDbType.SmallInt).Value = Status
            cmmEnd(SMSsendGet, 1, 0)
        End Function
    End Class
    ''' <summary>
    ''' 过程SMSsendOK
    ''' </summary>
    Public Class Cls_SMSsendOK
        Inherits ClsAcNew
        Public Property ID As Integer
        Public Property Status As Int16
        Public Function SMSsendOK(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            cmmStar(cnndata, "SMSsendOK")
            cmmdata.Parameters.Add("@ID", SqlDbType.Int).Value = ID
            cmmdata.Parameters.Add("@Status", SqlDbType.SmallInt).Value = Status
            cmmEnd(SMSsendOK, 1, 0)
        End Function
    End Class
    Public Class Cls_sp_decrypt
        '名称：存储过程sp_decrypt
        '功能： 过程sp_decrypt 解密
        Inherits ClsAcNex
        Public Property objectName As String
        ''' <summary>
        ''' The result is a StringBuilder, unlike the DataTable or Integer results elsewhere, yet it
        ''' comes back the same way: cmmEnd receives the function's return variable.
        ''' </summary>
        Public Function sp_decrypt(ByRef cnndata As SqlClient.SqlConnection) As System.Text.StringBuilder
            cmmStar(cnndata, "sp_decrypt")
            cmmdata.Parameters.Add("@objectName", SqlDbType.VarChar).Value = objectName
            cmmEnd(sp_decrypt, 1, 0)
        End Function
    End Class
End Module
