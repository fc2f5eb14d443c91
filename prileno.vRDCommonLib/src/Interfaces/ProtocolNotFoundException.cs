/*
 * Defines an application exception that can also carry the ConnectionProtocol that could not be
 * found, exposed read-only through Protocol. The protocol survives serialization: GetObjectData
 * stores it under the "Protocol" key, and the protected serialization constructor reads it back
 * from that key. Constructors without a protocol argument leave the field at its default value.
 */
using System;

using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Interfaces
{
    [Serializable]
    public class ProtocolNotFoundException : ApplicationException
    {
        private ConnectionProtocol protocol;

        public ConnectionProtocol Protocol
        {
            get { return protocol; }
        }

        public ProtocolNotFoundException()
            : base()
        { }

        public ProtocolNotFoundException(string message)
            : base(message)
        { }

        public ProtocolNotFoundException(string message, ConnectionProtocol prot)
            : base(message)
        {
            protocol = prot;
        }

        public ProtocolNotFoundException(string message, Exception inner)
            : base(message, inner)
        { }

        public ProtocolNotFoundException(string message, Exception inner, ConnectionProtocol prot)
            : base(message, inner)
        {
            protocol = prot;
        }

        /// <summary>
        /// Constructor needed for serialization when 
        /// exception propagates from a remoting server to the client.
        /// </summary>
        protected ProtocolNotFoundException(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
            // The key has to match the one written in GetObjectData, because
            // SerializationInfo.GetValue throws when the named entry is missing.
            protocol = (ConnectionProtocol)info.GetValue("Protocol", typeof(ConnectionProtocol));
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
            // The base call stores message, inner exception and stack data, so Protocol is added
            // alongside them rather than replacing them.
            base.GetObjectData(info, context);
            info.AddValue("Protocol", protocol, typeof(ConnectionProtocol));
        }
    }
}
