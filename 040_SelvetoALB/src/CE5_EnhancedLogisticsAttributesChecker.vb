''' <summary>
''' Declares a public class with no members, so it carries no state or behavior.
''' </summary>
Public Class CE5_EnhancedLogisticsAttributesChecker
End Class
