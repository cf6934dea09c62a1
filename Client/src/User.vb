''' <summary>
''' Holds a record for one user: an integer Id, a Name string, a Double Elo value, a Color and an
''' integer estat. Each property simply reads or writes its own private backing field with no
''' validation or change notification, so any value, including Nothing or negatives, is stored as
''' given. Until set, the fields keep their type defaults. Friend scope limits the class to its own
''' assembly.
''' </summary>
Friend Class User
        Private _Id As Integer
        Private _Name As String
        Private _Elo As Double
        Private _color As Color
        Private _estat As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Elo() As Double
            Get
                Return _Elo
            End Get
            Set(ByVal value As Double)
                _Elo = value
            End Set
        End Property

        Public Property color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        Public Property estat() As Integer
            Get
                Return _estat
            End Get
            Set(ByVal value As Integer)
                _estat = value
            End Set
        End Property
    End Class
