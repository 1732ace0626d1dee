''' <summary>
''' The MAKEDIS command's form. The form here that makes DIS files on its own is frmSurf2RegDis
''' (a TIN surface's triangle edges and breaklines to DIS, its points to REG), so MAKEDIS shows it.
''' </summary>
Friend Class frmMakeDis
    Inherits frmSurf2RegDis
End Class
