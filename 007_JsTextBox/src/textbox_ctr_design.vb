' Designer that removes CausesValidation from the properties shown for the text box.
Imports System.Windows.Forms.Design

Public Class textbox_ctr_design
    Inherits ControlDesigner
    Protected Overrides Sub PostFilterProperties _
        (ByVal properties As System.Collections.IDictionary)

        properties.Remove("CausesValidation")
    End Sub
End Class
