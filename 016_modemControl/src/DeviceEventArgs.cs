/*
 * Pairs an untyped payload object with a category saying whether it concerns the modem, RAS or
 * sleep/wakeup.
 */
namespace modemControl {
	class DeviceEventArgs {
		private object args;
		private EventType type;

		public DeviceEventArgs() {
		}

		public object eventArgs {
			get {
				return args;
			}
		}
		public EventType eventType {
			get {
				return type;
			}
		}

		public enum EventType {
			Unknown,
			Modem,
			RAS,
			SleepWakeup,
		}
	}
}
