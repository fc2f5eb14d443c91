' Wizard pages implementing this interface expose a read-only GuestOsFamily value.
Namespace GuestCustomization
    Public Interface IVECustomizeGuestOsWizardPage
        ReadOnly Property GuestOsFamily() As GuestOsFamily
    End Interface
End Namespace
