/*
 * Carries one BaseObject event: the object that raised it, its description, an untyped payload and
 * a Reactive flag. The flag is the only member that can change after construction.
 */
namespace Brivelin.CyCore
{
    using System;

    public class BaseObjectEventArgs : EventArgs
    {
        private readonly BaseObject sender;
        private readonly BaseObjectEventDescription description;
        /// <summary>
        /// The payload is untyped, so receivers must cast it to whatever class the sender passed.
        /// </summary>
        private readonly object data;
        private bool reactive;

        public BaseObjectEventArgs(BaseObject sender, BaseObjectEventDescription description, object data)
        {
            this.sender = sender;
            this.description = description;
            this.data = data;
            // The three-argument form leaves Reactive false. Use the four-argument form to raise a
            // reactive event.
            this.reactive = false;
        }

        public BaseObjectEventArgs(BaseObject sender, BaseObjectEventDescription description, object data, bool reactive)
        {
            this.sender = sender;
            this.description = description;
            this.data = data;
            this.reactive = reactive;
        }

        public BaseObject Sender
        {
            get
            {
                return this.sender;
            }
        }

        public BaseObjectEventDescription Description
        {
            get
            {
                return this.description;
            }
        }

        public object Data
        {
            get
            {
                return this.data;
            }
        }

        /// <summary>
        /// Because this is settable, a handler can change the flag on the shared args object, and
        /// anything that reads it later sees the new value.
        /// </summary>
        public bool Reactive
        {
            get
            {
                return this.reactive;
            }
            set
            {
                this.reactive = value;
            }
        }
    }
}
