/*
 * Internal enum naming serialization visibility choices within System.ComponentModel.
 */
namespace System.ComponentModel
{
    internal enum DesignerSerializationVisibility
    {
        Default,
        Content,
        Hidden,
        Visible,
    }
}
