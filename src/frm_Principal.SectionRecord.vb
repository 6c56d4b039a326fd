' A private five-string record of the main form, which holds one Servicios_Familias row for a
' section button; form code builds it once and reads its values back through read-only properties.
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values are fixed at construction, because only the constructor writes the private fields and
    ''' no property has a setter.
    ''' </summary>
    Private Class SectionRecord
        ''' <summary>
        ''' Each argument is stored as given, with no checks, so Nothing or empty strings come back
        ''' unchanged from the matching property.
        ''' </summary>
        Public Sub New(ByVal sSectionCode As String, ByVal sSectionName As String, ByVal sThirdValue As String, ByVal sColorArgb As String, ByVal sFifthValue As String)
            _sectionCode = sSectionCode
            _sectionName = sSectionName
            _thirdValue = sThirdValue
            _colorArgb = sColorArgb
            _fifthValue = sFifthValue
        End Sub

        Public ReadOnly Property SectionCode() As String
            Get
                Return _sectionCode
            End Get
        End Property

        Public ReadOnly Property SectionName() As String
            Get
                Return _sectionName
            End Get
        End Property

        Public ReadOnly Property ThirdValue() As String
            Get
                Return _thirdValue
            End Get
        End Property

        Public ReadOnly Property ColorArgb() As String
            Get
                Return _colorArgb
            End Get
        End Property

        Public ReadOnly Property FifthValue() As String
            Get
                Return _fifthValue
            End Get
        End Property

        ''' <summary>
        ''' These back the five properties in order, and the constructor assigns each of them once.
        ''' </summary>
        Private _sectionCode As String
        Private _sectionName As String
        Private _thirdValue As String
        Private _colorArgb As String
        Private _fifthValue As String
    End Class
End Class
