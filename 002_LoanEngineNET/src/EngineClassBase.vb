Public Class EngineClassBase
    Inherits EngineLicense

Public Event Dirty()
Public Event Changed()

    ''' <summary>
    ''' Optional prefix for the source that SetError reports; when it is empty, the raised source is
    ''' just the source that was passed in.
    ''' </summary>
    Private mstrClassName As String
    Private mlngLastErrNumber As Integer
    Private mstrLastErrDescription As String
    Private mstrLastErrSource As String
    ''' <summary>
    ''' Key used by the collection's key lookups and removals; Add sets it when given a non-empty
    ''' key, and nothing checks that it is unique.
    ''' </summary>
    Private mstrItemKey As String

    Private mblnIsDirty As Boolean
    Private mblnIsChanged As Boolean
    Private mblnIsSynchronised As Boolean

    Public Property ClassName() As String
        Get
            Return mstrClassName
        End Get
        Set(ByVal Value As String)
            mstrClassName = Value
        End Set
    End Property


    Public ReadOnly Property LastErrDescription() As String
        Get
            Return mstrLastErrDescription
        End Get
    End Property

    Public ReadOnly Property LastErrNumber() As Integer
        Get
            Return mlngLastErrNumber
        End Get
    End Property

    Public ReadOnly Property LastErrSource() As String
        Get
            Return mstrLastErrSource
        End Get
    End Property

    Public Property ItemKey() As String
        Get
            Return mstrItemKey
        End Get
        Set(ByVal Value As String)
            mstrItemKey = Value
        End Set
    End Property
     Public Property IsDirty() As Boolean
        Get
            Return mblnIsDirty
        End Get
        Set(Value As Boolean)
            mblnIsDirty = Value
        End Set
    End Property

    Public Property IsChanged() As Boolean
        Get
            Return mblnIsChanged
        End Get
        Set(Value As Boolean)
            mblnIsChanged = Value
        End Set
    End Property

    Public Property IsSynchronised() As Boolean
        Get
            Return mblnIsSynchronised
        End Get
        Set(Value As Boolean)
            mblnIsSynchronised = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag takes the passed value either way, but Dirty fires only when the value is True, so
    ''' clearing with False is silent; calling with no argument marks the object dirty.
    ''' </summary>
    Public Sub SetIsDirty(Optional ByRef IsDirty As Boolean = True)
        mblnIsDirty = IsDirty
        If mblnIsDirty Then
            RaiseEvent Dirty()
        End If

    End Sub

    ''' <summary>
    ''' Follows the SetIsDirty pattern: Changed is raised only when the flag is set True.
    ''' </summary>
    Public Sub SetChanged(Optional ByRef Changed As Boolean = True)
        mblnIsChanged = Changed
        If mblnIsChanged Then
            RaiseEvent Changed()
        End If

    End Sub

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so reference-typed fields of derived classes point at
    ''' the same objects as the original.
    ''' </summary>
    Public Function CopyObject() As Object

        Dim objCopy As Object = Nothing

        objCopy = MemberwiseClone()

        Return objCopy

    End Function

    ''' <summary>
    ''' Records the current Err number and description as the last error, then, unless NoRaise is
    ''' True, raises a new error with a fixed number whose message carries the original number and
    ''' description.
    ''' </summary>
    Public Sub SetError(Optional ByRef objError As ErrObject = Nothing, Optional ByRef strSource As String = "", Optional ByRef NoRaise As Boolean = False)
        If objError Is Nothing Then objError = Err
        ' An empty source falls back to the source of the current Err.
        If strSource = "" Then strSource = Err.Source

        mlngLastErrNumber = Err.Number
        mstrLastErrDescription = Err.Description
        mstrLastErrSource = strSource

        If Not NoRaise Then
            If mstrClassName = "" Then
                Err.Raise(-2147221494, strSource, "Data Engine Misbehaved on " & strSource & ", Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
            Else
                ' With ClassName "Loan" and strSource "Calc", the raised source is "Loan.Calc",
                ' while the message names only "Calc".
                Err.Raise(-2147221494, mstrClassName & "." & strSource, "Data Engine Misbehaved on " & strSource & ", Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
            End If
        End If

    End Sub

End Class
