Namespace Data.Eta.Models
''' <summary>
''' The service-card models of ManageHizmet. The card itself is ModelYardimciAraclarGrup.HIZMET,
''' inherited here, so one HIZMET serves both.
''' </summary>
Public Class ModelHizmetGrup
    Inherits ModelYardimciAraclarGrup
End Class
End Namespace
