/*
 * An empty internal class that declares this type name with no members.
 */
using System.ComponentModel.Design.Serialization;

namespace System.ComponentModel
{
	internal class ExpandableObjectConverter
	{
	}
}
