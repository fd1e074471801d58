using System;
using System.Reflection;

using Brivelin.PrilaZo;

namespace Brivelin.CySolid
{
   /// <summary>
   ///	The exception that is thrown when an error occurs because an object that
   ///	was expected to be a valid solid is invalid.
	///	</summary>
   public class InvalidSolidException : BaseException
   {
      /// <summary>
      /// The calling assembly is captured here and passed on, because a constructor chained through
      /// this class would otherwise report this assembly instead.
      /// </summary>
      public InvalidSolidException() : this(string.Empty, null, null,
                                               Assembly.GetCallingAssembly(),
                                               true)
      {
      }

      public InvalidSolidException(String message)
         : this(message, null, null, Assembly.GetCallingAssembly(), true)
      {
      }

      public InvalidSolidException(String message, Exception inner)
         : this(message, inner, null, Assembly.GetCallingAssembly(), true)
      {
      }

      /// <summary>
      /// The public constructors pass a null solid with logging on, so logging runs with no solid
      /// attached.
      /// </summary>
      internal InvalidSolidException( string message, Exception inner,
                                      Solid invalidSolid,
                                      Assembly assembly, bool logInvalidSolid )
         : base( message, inner )
      {
         Initialize(assembly);

         if ( logInvalidSolid == true )
         {
            // Logs the final Message, which is only set once the base constructor has run.
            Logging.Log(invalidSolid, Message, LoggingType.Error);
         }
      }
   }
}
