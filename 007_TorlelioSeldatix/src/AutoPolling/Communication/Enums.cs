/*
 * Lists the error codes for controller communication, covering connect, log-on, command,
 * disconnect and socket failures, each with a fixed integer value.
 */
namespace Torlelio.Seldatix.AutoPolling.Communication {
    public class Enums {
        public enum ErrorCode {
            /// <summary>
            /// NoError is -1, so an unassigned ErrorCode, which defaults to 0, reads as
            /// AlreadyConnected rather than NoError.
            /// </summary>
            NoError = -1,
            AlreadyConnected = 0,
            AlreadyLoggedOn = 1,
            ControllerDidNotRespondInATimelyManner = 2,
            ConnectedToControllerButNoResponse = 3,
            UnknownErrorCouldNotConnectToController = 4,
            AttemptToLogOnWhenDisconnected = 5,
            AttemptToLogOnTimedOut = 6,
            InvalidPassword = 7,
            AttemptToLogOnInvalidResponse = 8,
            UnknownLogOnFailure = 9,
            WaitingForCommandResponseTimedOut = 10,
            AttemptToSendCommandWhenNotLoggedOn = 11,
            UnknownFailureWhileDisconnecting = 12,
            AttemptToConnectTimedOut = 13,
            UnknownErrorWhileSendingCommand = 14,
            CommunicationSocketIsNull = 15,
            InvalidIPAddress = 16
        }
    }
}
