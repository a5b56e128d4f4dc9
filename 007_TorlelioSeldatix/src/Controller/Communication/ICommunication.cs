/*
 * Contract for connecting, logging on with a password, sending a command that waits for a given
 * response, and disconnecting.
 */
using System;

namespace Torlelio.Seldatix.Controller.Communication
{
    public interface ICommunication
    {
        bool Connect();
        bool Logon(String password);
        void Disconnect();
        String SendCommandAndWaitForResponse(String commandString,
            String waitForString);
    }
}
