''' <summary>
''' Controls live in the designer half; units 4–8 use CheckBoxNN names, not CbMoni.
''' </summary>
Public Class Form3

End Class
