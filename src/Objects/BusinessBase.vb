Namespace Objects
    ''' <summary>
    ''' Tracks whether an object is still unsaved (IsNew) and whether it changed since it was
    ''' loaded or saved (IsDirty). The data layer calls MarkOld after a load or a save.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BusinessBase
        Public Property Id As Integer

        Private _isNew As Boolean = True
        Public ReadOnly Property IsNew() As Boolean
            Get
                Return _isNew
            End Get
        End Property

        Private _isDirty As Boolean
        Public Overridable ReadOnly Property IsDirty() As Boolean
            Get
                Return _isDirty
            End Get
        End Property

        Protected Sub SetField(Of T)(ByRef field As T, ByVal value As T)
            If Not Object.Equals(field, value) Then
                field = value
                _isDirty = True
            End If
        End Sub

        Friend Sub MarkOld()
            _isNew = False
            _isDirty = False
        End Sub
    End Class
End Namespace
