' Shares one search routine between two search classes. ClsAllf holds the search values (KeyX, T1,
' T2, five Short switches and a sort text), and its protected Allf sends them under a name chosen
' by the caller. Cls_AllFind and Cls_AllFindX each call Allf with their own name, so both send the
' same parameters, except that @StrOrder is added only for "AllFind". Callers set properties on
' the subclass instance and then call its public method.
Partial Public Module ClTo_A
    Public Class ClsAllf : Inherits ClToMod.ClsAcNew
        ''' <summary>
        ''' These search fields belong to each instance, so a value set on one search object
        ''' does not carry over to any other search.
        ''' </summary>
        Private m_sKeyX As String
        Private m_sT1 As String
        Private m_sT2 As String
        Private m_iFullText As Short
        Private m_iOtherField As Short
        Private m_iCateGory As Short
        Private m_iCatalog As Short
        ''' <summary>
        ''' XML goes out as SmallInt, while the other four switches go out as TinyInt. Those four
        ''' must therefore be 0 to 255, and XML may use the full Short range.
        ''' </summary>
        Private m_iXML As Short
        '-----------------------------------------------------------------------------------------
        Public Property KeyX() As String
            Get
                Return m_sKeyX
            End Get
            Set(ByVal myv As String)
                m_sKeyX = myv
            End Set
        End Property
        Public Property T1() As String
            Get
                Return m_sT1
            End Get
            Set(ByVal myv As String)
                m_sT1 = myv
            End Set
        End Property
        Public Property T2() As String
            Get
                Return m_sT2
            End Get
            Set(ByVal myv As String)
                m_sT2 = myv
            End Set
        End Property
        Public Property FullText() As Short
            Get
                Return m_iFullText
            End Get
            Set(ByVal myv As Short)
                m_iFullText = myv
            End Set
        End Property
        Public Property OtherField() As Short
            Get
                Return m_iOtherField
            End Get
            Set(ByVal myv As Short)
                m_iOtherField = myv
            End Set
        End Property
        Public Property CateGory() As Short
            Get
                Return m_iCateGory
            End Get
            Set(ByVal myv As Short)
                m_iCateGory = myv
            End Set
        End Property
        Public Property Catalog() As Short
            Get
                Return m_iCatalog
            End Get
            Set(ByVal myv As Short)
                m_iCatalog = myv
            End Set
        End Property
        Public Property XML() As Short
            Get
                Return m_iXML
            End Get
            Set(ByVal myv As Short)
                m_iXML = myv
            End Set
        End Property
        ''' <summary>
        ''' Like the search fields above, the sort text belongs to each instance.
        ''' </summary>
        Private m_sStrOrder As String
        Public Property StrOrder() As String
            Get
                Return m_sStrOrder
            End Get
            Set(ByVal myv As String)
                m_sStrOrder = myv
            End Set
        End Property

        ''' <summary>
        ''' Allf is Protected, so only the subclasses reach it. It passes the given name to cmmStar
        ''' unchanged, fills cmmdata from the fields, and ends with cmmEnd, whose handling of the
        ''' return variable gives the DataTable.
        ''' </summary>
        Protected Function Allf(ByRef cnndata As Data.SqlClient.SqlConnection, ByVal Sname As String) As Data.DataTable
            cmmStar(cnndata, Sname)
            With cmmdata.Parameters
                .Add("@KeyX", SqlDbType.VarChar).Value = m_sKeyX
                .Add("@T1", SqlDbType.VarChar).Value = m_sT1
                .Add("@T2", SqlDbType.VarChar).Value = m_sT2
                .Add("@FullText", SqlDbType.TinyInt).Value = m_iFullText
                .Add("@OtherField", SqlDbType.TinyInt).Value = m_iOtherField
                .Add("@CateGory", SqlDbType.TinyInt).Value = m_iCateGory
                .Add("@Catalog", SqlDbType.TinyInt).Value = m_iCatalog
                .Add("@XML", SqlDbType.SmallInt).Value = m_iXML
                ' For "AllFindX" this branch is skipped, so a StrOrder set on a Cls_AllFindX
                ' instance is never sent.
                If Sname = "AllFind" Then
                    .Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder
                End If
            End With
            cmmEnd(Allf, 1, 0)
        End Function

    End Class

    Public Class Cls_AllFind : Inherits ClTo_A.ClsAllf
        Public Function AllFind(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            ' AllFind returns whatever Allf returns for the name "AllFind", and that call includes
            ' @StrOrder.
            AllFind = Allf(cnndata, "AllFind")
        End Function
    End Class

    Public Class Cls_AllFindX : Inherits ClTo_A.ClsAllf
        Public Function AllFindX(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            ' AllFindX sends the same search fields as AllFind, but without @StrOrder.
            AllFindX = Allf(cnndata, "AllFindX")
        End Function
    End Class
End Module
