/*
 * Wraps a tag as an Entity named KIList, with only a constructor.
 */
using PK;
namespace NXPK
{
	public class KIList : Entity
	{
        #region Constructor & Else.
        
        protected internal KIList(int tag) : base(tag) {}
        
        #endregion
	}
}
