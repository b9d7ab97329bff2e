''' <summary>
''' The values are explicit. Keep them unchanged when adding templates.
''' </summary>
Public Enum TemplateName
  Classic = 0
  Modern = 1
End Enum
