/*
 * Wraps a tag as a Primitive object, with only a constructor.
 */
using PK;
namespace NXPK
{
	public class Primitive:PKObject
	{
        #region Constructor & Else.
        
		protected internal Primitive(int tag) : base(tag) {}
        
        #endregion
	}
}
