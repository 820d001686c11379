/*
 * Wraps a tag as an Error object, with only a constructor.
 */
using PK;
namespace NXPK
{
	public class Error : PKObject
	{
        #region Constructor & Else.
        
        protected internal Error(int tag) : base(tag) {}
        
        #endregion
	}
}
