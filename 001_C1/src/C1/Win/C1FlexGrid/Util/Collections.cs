// Namespace imported by the style code (StyleContext.cs); nothing in it is used.
namespace C1.Win.C1FlexGrid.Util.Collections
{
}
