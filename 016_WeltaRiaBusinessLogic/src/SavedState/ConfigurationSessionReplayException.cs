/*
 * An Exception subclass with no members of its own; its three constructors pass an optional
 * message and inner exception straight to the base class.
 */
using System;
using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState {
    public class ConfigurationSessionReplayException : Exception {

        public ConfigurationSessionReplayException() {
        }
        public ConfigurationSessionReplayException(string message)
            : base(message) {
        }
        public ConfigurationSessionReplayException(string message, Exception innerException)
            : base(message, innerException) {
        }
    }
}
