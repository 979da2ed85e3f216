''' <summary>
''' A signature pad whose strokes are captured as data rather than as an image. Pressing the mouse
''' on PicBox starts a stroke: a new DataTable of X/Y points is added to the shared DataSet, and the
''' current color and width are appended to arrCol and arrWeg. Table i, color i and width i
''' therefore describe the same stroke. Moving while bMouse is set draws a segment from the last
''' point and appends the new point. Load and the clear button empty all three collections together
''' to keep them aligned, and callers check isOK after the form closes before reading Sdb,
''' ArrayColor and ArrayWeight.
''' </summary>
Public Class FormDrawPen
    Dim x1 As Integer                ' 用于保存当前鼠标所在的点的X,Y坐标
    Dim x2 As Integer
    Dim y1 As Integer
    Dim y2 As Integer
    Dim bMouse As Boolean = False   ' 用于保存鼠标按下时,再移动时才绘图    
    Dim col As Color = Color.Red    ' 设置默认画笔为红色
    Dim arrCol As New ArrayList()   ' 用于保存每条线的颜色
    Dim arrWeg As New ArrayList()   ' 用于保存每条线的宽度
    Dim fonW As Short = 1           ' 设置默认画笔为1
    ''' <summary>
    ''' A Pen keeps the color and width it was built with, so it is rebuilt whenever col or fonW
    ''' changes.
    ''' </summary>
    Dim p As New Pen(col, fonW)     ' 实例化一个画笔
    Private _isOk As Boolean                                                '是否点击了确定
    Private _Sdb As New DataSet                                             '保存签名的 DataSet
    Private _tdb As DataTable                                               '每画一笔保存一个表
    ''' <summary>
    ''' 颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ArrayColor() As ArrayList
        Get
            Return arrCol
        End Get
    End Property


    ''' <summary>
    ''' 线宽
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ArrayWeight() As ArrayList
        Get
            Return arrWeg
        End Get
    End Property
    ''' <summary>
    ''' 是否点击了确定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isOK() As Boolean
        Get
            Return _isOk
        End Get
    End Property
    ''' <summary>
    ''' 获取签名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Sdb() As DataSet
        Get
            Return _Sdb
        End Get
    End Property
    Private Sub FormDrawPen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Text = CStr(fonW)
        _isOk = False
        ' Empties any strokes left from an earlier session, so isOK and Sdb only describe this
        ' one.
        _Sdb.Tables.Clear()
        arrCol.Clear()
        arrWeg.Clear()
    End Sub

    Private Sub FormDrawPen_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        bMouse = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSetColor.Click
        If ColorDialog1.ShowDialog() = DialogResult.OK Then

            LabColor.BackColor = ColorDialog1.Color
            col = ColorDialog1.Color
            p = New Pen(col, fonW)
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' CShort throws if the box holds non-numeric text.
        fonW = CShort(ComboBox1.Text)
        p = New Pen(col, fonW)
    End Sub

    Private Sub PicBox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseClick
        bMouse = True
    End Sub

    Private Sub PicBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseDown
        ' 当鼠标按下认为是一笔的开始,所以记录下此时的坐标
        bMouse = True
        x1 = e.X
        y1 = e.Y
        ' Each stroke gets its own table, which the DataSet keeps after _tdb is replaced by the
        ' next press.
        _tdb = New DataTable
        _tdb.Columns.Add("X", GetType(System.Int16))        '添加一个x列
        _tdb.Columns.Add("Y", GetType(System.Int16))        '添加一个y列
        ' Pressing at (10,20) stores (10,20) as the stroke's first row.
        _tdb.Rows.Add(x1, y1)                               '添加一行 
        _Sdb.Tables.Add(_tdb)                               '把本笔内容添加到 dataset 中
        arrCol.Add(col)
        ' Stores the width as a Short, matching fonW.
        arrWeg.Add(fonW)
    End Sub

    Private Sub PicBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseMove
        ' 鼠标移动时认为是一笔的中间,所以一直画线到鼠标移动到的点
        If bMouse Then
            x2 = e.X
            y2 = e.Y
            ' PicBox.CreateGraphics输出的图画不会使PicBox.Image为Empyt
            ' 它输出的图画和控件是在同一层的                        
            Dim g As Graphics = PicBox.CreateGraphics()
            ' Continuing from (10,20), a move to (13,22) draws that segment, shifts the start
            ' point to (13,22) and records it as the next row.
            g.DrawLine(p, x1, y1, x2, y2)
            g.Dispose()
            x1 = x2
            y1 = y2
            _tdb.Rows.Add(x1, y1)           '添加一行 
        End If
    End Sub

    Private Sub PicBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicBox.MouseUp
        ' 当鼠标抬起时,亦认为是本笔的结束,设置bMouse为False
        bMouse = False
    End Sub
   
    Private Sub butClsColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClsColor.Click
        ' Lines drawn through CreateGraphics are not kept in PicBox.Image, so a repaint erases
        ' them.
        PicBox.Refresh()
        _Sdb.Tables.Clear()
        arrCol.Clear()
        arrWeg.Clear()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only this button sets the flag, so closing any other way leaves isOK False.
        _isOk = True
        Me.Close()
    End Sub
End Class
