''' <summary>
''' The values are explicit. Keep them unchanged when adding templates.
''' </summary>
Public Enum TemplateName
  Classic = 0
  Modern = 1
  ''' <summary>
  ''' The styles of the program that hosts the report server (006 Gallanix): ApplyTheme merges no
  ''' dictionary, so the controls take the program's own resources.
  ''' </summary>
  DinaGallanixTemplate = 2
End Enum
