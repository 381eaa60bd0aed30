/*
 * An Exception subclass that adds no state and only forwards its three constructors to
 * System.Exception.
 */
using System;



namespace Atalasoft.Imaging.Codec.Pdf
{
    [System.Serializable]
    public class WrongPasswordException 
        : System.Exception
    {
        /// <summary>
        /// This protected constructor is needed together with the Serializable attribute so that
        /// the runtime can rebuild the exception from SerializationInfo.
        /// </summary>
        protected WrongPasswordException( System.Runtime.Serialization.SerializationInfo info , System.Runtime.Serialization.StreamingContext context )
            : base( info,context )
        {
        }

        public WrongPasswordException( string message , Exception innerException )
            : base( message , innerException )
        {
        }

        public WrongPasswordException( string message )
            : base( message )
        {
        }
    }
}
