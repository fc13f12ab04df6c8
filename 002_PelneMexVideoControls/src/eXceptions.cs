/* Implemented Exceptions classes.
 * There are:
 *		EndOfBufferException
 *		StillFetchingDataException
 *		EndOfFileReachedException
*/
using System;

namespace PelneMex.VideoControls
{
    /// <summary>
    /// Signals that the container's read pointer has left its buffer.
    /// </summary>
    internal class EndOfBufferException : System.Exception
    {
        public EndOfBufferException()
        {
        }
    }
    /// <summary>
    /// Signals a read attempted before the container's fetch completed.
    /// </summary>
    internal class StillFetchingDataException : System.Exception
    {
        public StillFetchingDataException()
        {
        }
    }

    internal class EndOfFileReachedException : System.Exception
    {
        public int Container = -1;
        public EndOfFileReachedException(int Ctr)
        {
            // Sequentially numbered container id on which the decoding gave up
            Container = Ctr;
        }
    }
}
