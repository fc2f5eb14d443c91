' Event data for an IP address field whose value fell outside its allowed range; the constructor
' sets the value and the range array once, and both are exposed read-only.
Option Strict On
Namespace Controls.WizardControls
    Public Class IpAddressFieldOutOfRangeEventArgs : Inherits System.EventArgs
        Private m_FieldValue As Int32 = -1
        Private m_FieldRange() As Int32
        Public ReadOnly Property FieldValue() As Int32
            Get
                Return m_FieldValue
            End Get
        End Property

        Public ReadOnly Property FieldRange() As Int32()
            Get
                Return m_FieldRange
            End Get
        End Property
        Public Sub New(ByVal value As Int32, ByVal range() As Int32)
            m_FieldValue = value
            m_FieldRange = range
        End Sub
    End Class
End Namespace
