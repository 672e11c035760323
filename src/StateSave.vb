''' <summary>
''' 保存checkbox 状态
''' </summary>
<Serializable()>
Public Class CheckboxState
    ''' <summary>
    ''' checkbox 控件名
    ''' </summary>
    Public Property ControlName As String

    ''' <summary>
    ''' checkbox 控件状态
    ''' </summary>
    Public Property IsChecked As Boolean

    ''' <summary>
    ''' 缺省构造函数 必须
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 构造函数，持久化保存checkbox 状态
    ''' </summary>
    ''' <param name="name">checkbox 控件名</param>
    ''' <param name="checked">当前 checkbox 控件值</param>
    Public Sub New(name As String, checked As Boolean)
        ' Name and value are stored as given; Nothing, empty or duplicate names are not checked
        ' here.
        ControlName = name
        IsChecked = checked
    End Sub
End Class

''' <summary>
''' 保存Textbox {文本框） 状态
''' </summary>
Public Class TextboxState
    ''' <summary>
    ''' 文本框名称
    ''' </summary>
    Public Property ControlName As String

    ''' <summary>
    ''' 文本框值
    ''' </summary>
    Public Property TextValue As String

    ''' <summary>
    ''' 缺省构造函数 必须
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 即构造函数
    ''' </summary>
    ''' <param name="name">文本框名称</param>
    ''' <param name="value">文本框值</param>
    Public Sub New(name As String, value As String)
        ' Stored as given. Unlike CheckboxState, this class carries no Serializable attribute.
        ControlName = name
        TextValue = value
    End Sub
End Class

''' <summary>
''' 自定义窗体状态类
''' </summary>
<Serializable()>
Public Class FormSettings
    ''' <summary>
    ''' checkbox列表
    ''' </summary>
    Private _CheckboxStates As List(Of CheckboxState)
    ''' <summary>
    ''' textbox 列表
    ''' </summary>
    Private _TextboxValues As List(Of TextboxState)

    ''' <summary>
    ''' textbox 列表属性
    ''' </summary>
    Public Property TextboxValues As List(Of TextboxState)
        Get
            ' Returns Nothing until a list is assigned, so callers must check before looping.
            Return _TextboxValues
        End Get
        Set
            ' Keeps the caller's list itself, so later changes to that list show up here.
            _TextboxValues = Value
        End Set
    End Property

    ''' <summary>
    ''' checkbox列表属性
    ''' </summary>
    Public Property CheckboxStates As List(Of CheckboxState)
        Get
            ' Also Nothing until set; no empty list is created.
            Return _CheckboxStates
        End Get
        Set
            _CheckboxStates = Value
        End Set
    End Property
End Class
