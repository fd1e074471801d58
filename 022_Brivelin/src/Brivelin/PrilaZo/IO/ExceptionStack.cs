using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Brivelin.PrilaZo.Globalization;


namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Collects exceptions raised during a process and composes a message from them.
	/// </summary>
	public class ExceptionStack
	{
		#region Private Fields

		/// <summary>
		/// Is true if a process was aborted either by user or by an error that halted processing.
		/// </summary>
        private bool _ProcessAborted = false;

		/// <summary>
		/// The stack of exceptions that can be stored.
		/// </summary>
        private readonly Stack _Exceptions = new Stack();

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="ExceptionStack"/> class.
		/// </summary>
		public ExceptionStack()
		{
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets a boolean value indicating a either a process has been aborted or any process has created errors.
		/// </summary>
        public bool HasErrors
        {
            get { return this._Exceptions.Count > 0 || this._ProcessAborted; }
        }

		/// <summary>
		/// Gets a boolean value indicating whether the process associated with this exception
		/// stack has aborted.
		/// </summary>
        public bool ProcessAborted
        {
            get { return this._ProcessAborted; }
            set { this._ProcessAborted = value; }
        }

		/// <summary>
		/// Gets the stack of exceptions contained.
		/// </summary>
        public Stack Exceptions
        {
            get { return this._Exceptions; }
        }

		#endregion

		#region ExceptionStack Methods

		/// <summary>
		/// Resets this exception stack.
		/// </summary>
		public void Reset()
		{
			this._ProcessAborted = false;
			this._Exceptions.Clear();
		}

		/// <summary>
		/// Composes a string from all the exceptions stored in this exception stack.
		/// </summary>
		/// <param name="message">The message header for the final string composed.</param>
		/// <returns>The string composed of all the exceptions stored.</returns>
		public string ComposeMessage(string message)
		{
			StringBuilder sb = new StringBuilder(message);
            sb.Append(Environment.NewLine);

            if (this._Exceptions.Count == 0)
            {
                sb.Append(Environment.NewLine);
                sb.Append(15906.L());
            }
            else
            {
                foreach (Object obj in this._Exceptions)
                {
                    Exception ex = obj as Exception;

                    if (ex != null)
                    {
                        sb.Append(Environment.NewLine);

                        BaseUserException uex = ex as BaseUserException;

                        if (uex != null)
                            sb.Append(uex.LocalizedUserMessage);
                    }
                }
            }
            
			return sb.ToString();
		}

		#endregion

	}
}
