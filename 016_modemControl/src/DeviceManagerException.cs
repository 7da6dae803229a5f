using System;

namespace modemControl
{
    /// <summary>
    /// Thrown by DeviceManager when the unit has no usable modem.
    /// </summary>
    public class DeviceManagerException : Exception
    {
        public DeviceManagerException(string message) : base(message)
        {
        }
    }
}
