''' <summary>
''' Contracts for child windows, employee-change notifications, rebinding and a cursor-style
''' recordset with edit modes. The employee hooks bracket a change with a cancellable before call
''' and an after call. The recordset groups navigation, find, edit and bookmark members so forms can
''' drive any data source through one type.
''' </summary>
Friend Interface IChildWindow
    Sub Show(ByVal show As Boolean)
    ReadOnly Property IsTopWindow() As Boolean
End Interface

Friend Interface IFuncionarios
    ''' <summary>
    ''' ByRef, so the implementer can write back a flag that the caller reads after the call
    ''' returns.
    ''' </summary>
    Sub AntesDaMudancaDeFuncionario(ByRef rblnCancelar As Boolean)
    Sub DepoisDaMudancaDeFuncionario(ByVal vblnMudouEmpresa As Boolean)
    Sub MudouMasNaoAtualizou(ByVal vblnMudouEmpresa As Boolean)
End Interface

Friend Enum RecordsetEditMode
    EditNone
    EditInProgress
    EditAdd
End Enum

Friend Interface IRecordset

    Sub AddNew()

    Sub CancelUpdate()

    Function Clone() As IRecordset


    Sub CloseRecordset()

    Sub Delete()

    Sub Edit()

    Function FindFirst(ByVal criteria As String) As Boolean

    ReadOnly Property FieldsCount() As Integer

    Property FieldVal(ByVal fieldIndex) As Object

    ''' <summary>
    ''' Default member, so rs("X"), rs!X and rs.Item("X") read and write FieldVal.
    ''' </summary>
    Default Property Item(ByVal fieldIndex As Object) As Object

    Sub MoveFirst()

    Sub MoveLast()

    Sub MoveNext()

    Sub MovePrevious()

    Sub Requery()

    Function Update(Optional ByVal removeNulls As Boolean = False) As Integer


    ReadOnly Property AbsolutePosition() As Integer

    ReadOnly Property BOF() As Boolean
    Property Bookmark() As Object
    ''' <summary>
    ''' Returns Short rather than RecordsetEditMode, whose members are 0, 1 and 2, so callers
    ''' convert before comparing.
    ''' </summary>
    ReadOnly Property EditMode() As Short


    ReadOnly Property EOF() As Boolean

    ReadOnly Property NoMatch() As Boolean

    ReadOnly Property PercentPosition() As Single

    ReadOnly Property RecordCount() As Integer

End Interface

Friend Interface IBounded
    Sub UnBound()
    Sub ReBind()
End Interface
