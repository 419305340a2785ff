Namespace Core.UI.Tree

    ''' <summary>
    ''' Nodo del fascicolo tecnico, classificato per gruppo (il Tipo della sezione).
    ''' </summary>
    Public Class clNodoFT

        Public Property GroupName() As String = String.Empty

        ''' <summary>
        ''' Sezione prevista dal sistema (ha un gruppo); le sezioni aggiunte dall'utente non ne hanno.
        ''' </summary>
        Public ReadOnly Property IsSistema() As Boolean
            Get
                Return Not String.IsNullOrEmpty(GroupName)
            End Get
        End Property

        ''' <summary>
        ''' Capitolo del fascicolo (gruppi S10, S20...).
        ''' </summary>
        Public ReadOnly Property IsCapitolo() As Boolean
            Get
                Return GroupName IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(GroupName, "^S\d\d$")
            End Get
        End Property

    End Class

End Namespace
