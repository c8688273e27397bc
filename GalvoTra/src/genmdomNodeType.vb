''' <summary>
''' Values 1 to 12 follow the DOM node type codes, with 0 for UnKnown; PDDT_ELEMENT is an alias
''' equal to ElementNode (1).
''' </summary>
Public Enum genmdomNodeType
    UnKnown = 0
    ElementNode = 1
    AttributeNode = 2
    TextNode = 3
    CdataSectionNode = 4
    EntityReferenceNode = 5
    EntityNode = 6
    ProcessingInstructionNode = 7
    CommentNode = 8
    DocumentNode = 9
    DocumentTypeNode = 10
    DocumentFragmentNode = 11
    NotationNode = 12
    ' Aliases of the members above.
    PDDT_ELEMENT = ElementNode
End Enum
