/*
 * A controller subclass of MultiflexSeriesController that adds no state and passes each of its
 * three constructors (no arguments, host with port, host with COM port name) straight to the
 * matching base constructor.
 */
using System.Collections;

namespace Torlelio.Seldatix.Controller {
    public class MultiflexM10Controller : MultiflexSeriesController {

        public MultiflexM10Controller() : base() {
        }

        public MultiflexM10Controller(string host, int port) : base(host, port) {

        }

        public MultiflexM10Controller(string host, string comPort) : base(host, comPort) {
        }

        public string SendCommand(CommandType commandType, ArrayList fields) {

            string rt = "";

            return rt;
        }
    }
}
