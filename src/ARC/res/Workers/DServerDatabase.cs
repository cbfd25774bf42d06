using Discord;
using Discord.WebSocket;
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

namespace ARC.res.Workers {
    /// <summary>
    /// Discord bot client that reads the newest message from one text channel in one server. The
    /// token and both ids are fixed at construction; SetTargetDatabase can repoint the ids later.
    /// </summary>
    public class DServerDatabase {

        protected ulong _referencedTargetServerId, _referencedUpdatesChannel;
        protected string _clientToken;
        protected bool _init;

        public DiscordSocketClient DiscordClient { get => _client; }

        public void SetTargetDatabase(ulong updChannelId, ulong updGuildId) {
            _referencedTargetServerId = updGuildId;
            _referencedUpdatesChannel = updChannelId;
        }

        protected DiscordSocketClient _client = null;
        public DServerDatabase(string botToken, ulong targetServerId, ulong updateChannel) {
            // create bot
            _client = new DiscordSocketClient();
            // start bot
            // The object counts as initialised only once login and start succeed; a failure is
            // written to the console and leaves it uninitialised.
            Task.Run(async () => {
                Thread.Sleep(5);
                _client.Log += _client_Log;
                try {
                    await _client.LoginAsync(TokenType.Bot, botToken);
                    await _client.StartAsync();
                    _init = true;
                } catch (Exception x) {
                    Console.WriteLine(x.Message);
                }
                return Task.CompletedTask;
            });
            _clientToken = botToken;
            _referencedUpdatesChannel = updateChannel;
            _referencedTargetServerId = targetServerId;
            // Ready may already have fired by the time this handler is attached, in which case
            // Ready is never raised here.
            _client.Ready += _client_Ready;
        }

        private Task _client_Log(LogMessage arg) {
            Console.WriteLine(arg.Message);
            return Task.CompletedTask;
        }

        /// <summary>
        /// Returns the clean content of the latest message, or an empty string when the channel is
        /// missing, empty or the object was not initialised.
        /// </summary>
        public async Task<string> FetchUpdates() {
            if (_init) {
                // GetGuild reads the client's cache, so it gives null before the client has
                // reached Ready or for an unknown server, and the channel is then missing.
                var guild = _client.GetGuild(_referencedTargetServerId);
                var channel = guild?.GetChannel(_referencedUpdatesChannel);
                if (channel != null) {
                    if (channel.GetChannelType() == ChannelType.Text) {
                        var messageChannel = channel as IMessageChannel;
                        // Asking for a limit of one message yields only the newest message.
                        var messages = await messageChannel.GetMessagesAsync(1).FlattenAsync();
                        var latest = messages.FirstOrDefault();
                        if (latest != null) {
                            return latest.CleanContent;
                        } else {
                            return string.Empty;
                        }
                    } else {
                        // A non-text channel falls through to the final empty return; it breaks
                        // only into an attached debugger.
                        if (System.Diagnostics.Debugger.IsAttached) System.Diagnostics.Debugger.Break();
                    }
                } else {
                    System.Diagnostics.Debug.WriteLine("Canal no encontrado.");
                    return string.Empty;
                }
            }
            return string.Empty;
        }

        public event EventHandler Ready;

        private Task _client_Ready() {
            Ready?.Invoke(this, null);
            System.Diagnostics.Debug.WriteLine("Client Initialized.");
            return Task.CompletedTask;
        }

        /// <summary>
        /// Logout and stop are waited for, so Dispose runs once the connection is shut down.
        /// </summary>
        ~DServerDatabase() {
            _client?.LogoutAsync().Wait();
            _client?.StopAsync().Wait();
            _client?.Dispose();
        }

    }
}
