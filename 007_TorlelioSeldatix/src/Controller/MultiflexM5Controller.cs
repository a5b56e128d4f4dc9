/*
 * Declares a standalone controller class whose only member, a parameterless constructor, just
 * calls the object base constructor.
 */
using System.Web;

namespace Torlelio.Seldatix.Controller {
    public class MultiflexM5Controller{
        public MultiflexM5Controller() : base() {
        }
    }
}
