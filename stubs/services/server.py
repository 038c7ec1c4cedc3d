#!/usr/bin/python3
# STAND-IN for the SybeTor client's servers (account, address and proxy-auth services).
# It is not the real service: a small local replacement for running and testing the client
# under Mono on Linux. Python 3 standard library only. Listens on 127.0.0.1 only:
#   443, 8443 (TLS)  ssl.service.example, sslb.service.example, www.vpnprovider.example
#   80 (HTTP)        dns.vpnresolver.example
#   3143 (TLS)       proxy-*.proxy.example  (/cgi-bin/proxyauth)
# and /test/* on every listener and host name (test-only switches).
# `server.py --hosts` prints the /etc/hosts lines, `--san` the certificate host names.
import datetime, hashlib, json, os, secrets, ssl, string, sys, threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit, parse_qs

STATE_DIR = os.environ.get("SYBETOR_SERVICES_DIR", "/tmp/sybetor-services")
ACCOUNTS = os.environ.get("SYBETOR_ACCOUNTS", os.path.join(STATE_DIR, "accounts.json"))
TRIAL_DAYS = int(os.environ.get("SYBETOR_TRIAL_DAYS", "7"))
# GetUserNamePassword sends the lower-case hex MD5 of this UTF-8 string as pwd=.
SECRET = os.environ.get("SYBETOR_SHARED_SECRET", "<shared-secret>")
PWD_HASH = hashlib.md5(SECRET.encode("utf-8")).hexdigest()

SERVICE_HOSTS = ["ssl.service.example", "sslb.service.example", "www.vpnprovider.example"]
DNS_HOST = "dns.vpnresolver.example"
# Answers checkdnspoisoning takes as "not poisoned" (only resolved by the client, never contacted).
NOT_POISONED = [("203.0.113.24", "test.garrofen.example"), ("203.0.113.24", "test.sybetor.example")]

# The stand-in's VPN server list: every host name the server buttons hand to
# addVpnConfiguration / getipaddressbyname / getServerAddressByName (Form1.MenuAndServers.vb, Form1.ServersAndPurchase.vb).
SERVERS = """
ip-us.tunnel.example ip-ca.tunnel.example ip-au.tunnel.example ip-uk.tunnel.example
l2tp-uk.tunnel.example ip-fr.tunnel.example ip-de.tunnel.example ip-se.tunnel.example
ip-nl.tunnel.example ip-lx.tunnel.example ip-ch.tunnel.example ip-it.tunnel.example
ip-sp.tunnel.example ip-rnd.tunnel.example ip-free.tunnel.example
ip-ru.sybetor.com ip-tk.sybetor.com ip-in.sybetor.com ip-sg.sybetor.com ip-eg.sybetor.com
ip-hk.sybetor.com ip-jp.sybetor.com ip-as.sybetor.com ip-bg.sybetor.com ip-cz.sybetor.com
ip-ro.sybetor.com ip-cl.sybetor.com ip-is.sybetor.com ip-pl.sybetor.com ip-hg.sybetor.com
ip-pa.sybetor.com
""".split()
ADDRESS = {name: "127.0.1.%d" % (i + 1) for i, name in enumerate(SERVERS)}
BY_LABEL = {name.split(".")[0]: name for name in SERVERS}


def proxy_host(server):
    label = server.split(".")[0]
    return "proxy-%s.proxy.example" % (label[3:] if label.startswith("ip-") else label)


PROXY = {name: proxy_host(name) for name in SERVERS}
PROXY_HOSTS = set(PROXY.values())

lock = threading.Lock()
down = set()          # host names refused by the /test/down switch


def load():
    try:
        with open(ACCOUNTS) as f:
            return json.load(f)
    except FileNotFoundError:
        return {}


def save(accounts):
    os.makedirs(os.path.dirname(ACCOUNTS) or ".", exist_ok=True)
    tmp = ACCOUNTS + ".tmp"
    with open(tmp, "w") as f:
        json.dump(accounts, f, indent=1, sort_keys=True)
    os.replace(tmp, ACCOUNTS)


def rand(n):
    return "".join(secrets.choice(string.ascii_letters + string.digits) for _ in range(n))


def account_for(accounts, mac):
    """The account of this MAC, made as a free trial on first sight (caller holds lock and saves)."""
    if mac not in accounts:
        users = {a["user"] for a in accounts.values()}
        user = rand(10)
        while user in users:
            user = rand(10)
        expiry = datetime.date.today() + datetime.timedelta(days=TRIAL_DAYS)
        accounts[mac] = {"user": user, "password": rand(8),
                         "expiry": expiry.isoformat(), "subscription": "FREE"}
    return accounts[mac]


def account_line(a):
    # GetUserNamePassword: Mid(t,2,10) user, Mid(t,13,8) password, Mid(t,22,10) expiry,
    # Mid(t,33,4) subscription; positions 1, 12, 21 and 32 are separators. 36 characters.
    return "|%s|%s|%s|%s" % (a["user"], a["password"], a["expiry"], a["subscription"])


class Handler(BaseHTTPRequestHandler):
    timeout = 30

    def reply(self, body, code=200):
        data = body.encode("utf-8")
        self.send_response(code)
        self.send_header("Content-Type", "text/plain; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        host = urlsplit("//" + (self.headers.get("Host") or "").strip()).hostname or ""
        with lock:
            refused = host in down
        if refused:                      # host taken down: close without an answer
            self.close_connection = True
            self.log_message("refused (down) host %s", host)
            return
        url = urlsplit(self.path)
        q = {k: v[0] for k, v in parse_qs(url.query, keep_blank_values=True).items()}
        path = url.path

        if path.startswith("/test/"):
            return self.test(path, q)
        if host in SERVICE_HOSTS:
            if path == "/sybetor_addfreetrial_windows2.php":
                mac = q.get("macaddress", "").strip()
                if q.get("pwd") != PWD_HASH or not mac:
                    return self.reply("")
                with lock:
                    accounts = load()
                    a = account_for(accounts, mac)
                    save(accounts)
                return self.reply(account_line(a))
            if path == "/sybetor_myipaddress.php":
                return self.reply(self.client_address[0])
            if path == "/sybetor_getipaddress.php":
                name = q.get("name", "").strip().lower()
                return self.reply(ADDRESS.get(name, q.get("name", "")))
            if path == "/sybetor_getipaddressname2.php":
                return self.reply(PROXY.get(q.get("name", "").strip().lower(), ""))
        elif host == DNS_HOST and path == "/getip.php":
            label = q.get("name", "").strip().lower()
            return self.reply(ADDRESS.get(BY_LABEL.get(label), q.get("name", "")))
        elif host in PROXY_HOSTS and path == "/cgi-bin/proxyauth":
            login, pwd = q.get("login", ""), q.get("pwd", "")
            with lock:
                ok = any(a["user"] == login and a["password"] == pwd for a in load().values())
            return self.reply("OK" if ok else "KO")
        self.reply("not found", 404)

    def test(self, path, q):
        """Test-only switches. Never called by the client."""
        if path == "/test/account":
            mac = q.get("macaddress", "").strip()
            sub, expiry = q.get("subscription"), q.get("expiry")
            if not mac or (sub is not None and (len(sub) != 4 or not sub.isalnum())):
                return self.reply("bad macaddress or subscription (4 letters, e.g. ELIT)", 400)
            if expiry is not None:
                try:
                    datetime.datetime.strptime(expiry, "%Y-%m-%d")
                except ValueError:
                    return self.reply("bad expiry (yyyy-MM-dd)", 400)
            with lock:
                accounts = load()
                a = account_for(accounts, mac)
                if sub is not None:
                    a["subscription"] = sub
                if expiry is not None:
                    a["expiry"] = expiry
                save(accounts)
            return self.reply(account_line(a))
        if path == "/test/down":
            h, flag = q.get("host", "").strip().lower(), q.get("down", "1")
            if not h or flag not in ("0", "1"):
                return self.reply("need host=H&down=1|0", 400)
            with lock:
                (down.add if flag == "1" else down.discard)(h)
                now = sorted(down)
            return self.reply("down: " + " ".join(now))
        if path == "/test/secret":       # the shared secret the account service expects
            global PWD_HASH
            PWD_HASH = hashlib.md5(q.get("value", SECRET).encode("utf-8")).hexdigest()
            return self.reply("ok")
        self.reply("not found", 404)

    def log_message(self, fmt, *args):
        sys.stderr.write("%s %s:%d %s\n" % (datetime.datetime.now().isoformat(timespec="seconds"),
                                            self.server.server_address[0],
                                            self.server.server_address[1], fmt % args))


class TLSServer(ThreadingHTTPServer):
    def __init__(self, addr, ctx):
        super().__init__(addr, Handler)
        self.ctx = ctx

    def finish_request(self, request, client_address):
        # The handshake runs in the request's own thread, not in the accept loop.
        request.settimeout(30)
        try:
            tls = self.ctx.wrap_socket(request, server_side=True)
        except (ssl.SSLError, OSError) as e:
            sys.stderr.write("TLS handshake from %s refused/failed: %s\n" % (client_address[0], e))
            return
        try:
            Handler(tls, client_address, self)
        finally:
            tls.close()


def tls_context():
    ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    ctx.load_cert_chain(os.path.join(STATE_DIR, "server.crt"), os.path.join(STATE_DIR, "server.key"))

    def sni(sock, name, _ctx):
        with lock:
            if name and name.lower() in down:
                sys.stderr.write("TLS handshake refused (down) for SNI %s\n" % name)
                return ssl.ALERT_DESCRIPTION_HANDSHAKE_FAILURE
        return None
    ctx.sni_callback = sni
    return ctx


def main():
    if sys.argv[1:] == ["--hosts"]:
        for h in SERVICE_HOSTS + [DNS_HOST] + sorted(PROXY_HOSTS):
            print("127.0.0.1 " + h)
        for h in SERVERS:                # the VPN servers at their stand-in addresses
            print(ADDRESS[h] + " " + h)
        for ip, h in NOT_POISONED:
            print(ip + " " + h)
        return
    if sys.argv[1:] == ["--san"]:
        print("\n".join(SERVICE_HOSTS + [DNS_HOST] + sorted(PROXY_HOSTS)))
        return
    ctx = tls_context()
    servers = [TLSServer(("127.0.0.1", 443), ctx), TLSServer(("127.0.0.1", 8443), ctx),
               ThreadingHTTPServer(("127.0.0.1", 80), Handler), TLSServer(("127.0.0.1", 3143), ctx)]
    for s in servers[:-1]:
        threading.Thread(target=s.serve_forever, daemon=True).start()
    sys.stderr.write("stand-in services listening on 127.0.0.1:443,8443,80,3143 (accounts: %s)\n" % ACCOUNTS)
    sys.stderr.flush()
    try:
        servers[-1].serve_forever()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    main()
