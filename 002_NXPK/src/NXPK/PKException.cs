/*
 * Turns kernel error codes into exceptions. TryCreate returns without effect for no_errors and
 * otherwise throws a PKException carrying the numeric code.
 */
using System;
using PK;
namespace NXPK
{
    public class PKException : ApplicationException
    {
        /// <summary>
        /// Internal, so code outside this assembly only receives these exceptions and cannot create
        /// them.
        /// </summary>
        internal PKException( int errCode, string message) : base(message)
        {
            ErrorCode = errCode;
        }

        /// <summary>
        /// Holds the kernel code as an int, so callers can branch on it without parsing the
        /// message.
        /// </summary>
        public int ErrorCode { get; }
        
        public static void TryCreate(ERROR.code_t errCode)
        {
            int code = (int)errCode;
            if (errCode != ERROR.code_t.no_errors)
            {
                var message = $"{code}".Replace('_', ' ');
                throw new PKException(code, message);
            }
        }
    }
}
