#!/usr/bin/python3
"""Stand-in for the suite's FTP servers (update, file, backup, activation and LAN servers).

A real FTP server: Debian's pyftpdlib, on loopback. Every account that the parts' code (or a
part's settings) names is listed in accounts.txt beside this file as "user<TAB>password"; one
user may have several passwords. Each user's home is ROOT/<user>, made at its first login, with
full rights. Usage: ftp_server.py ROOT PORT [PORT ...]

It also plays the activation (licence) server, which can't be had here and always refuses: the
activation accounts (ACTIVATION_ACCOUNTS) log on, rename and delete, but listing their folder and
reading a file from it are refused (550); so are listing and reading the activation folder
("activation", Dalritia's actV_folder) of any other account. This holds whatever files lie there,
also files put there by hand.
"""
import os
import sys
import threading

from pyftpdlib.authorizers import AuthenticationFailed, DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.ioloop import IOLoop
from pyftpdlib.servers import ThreadedFTPServer


ACTIVATION_ACCOUNTS = ("activation.user@updates.example", "activation@files.example")
ACTIVATION_FOLDER = "activation"


class ActivationRefusingHandler(FTPHandler):
    """Refuses listing and reading the activation server's folders (550); everything else as pyftpdlib does."""

    def process_command(self, cmd, *args, **kwargs):
        if cmd in ("LIST", "NLST", "MLSD", "MLST", "STAT", "RETR") and args and args[0]:
            inside = os.path.relpath(os.path.realpath(args[0]), os.path.realpath(self.fs.root)).split(os.sep)
            if self.username in ACTIVATION_ACCOUNTS or inside[0] == ACTIVATION_FOLDER:
                self.respond("550 Activation refused.")
                self.log("%s %s 550 activation refused" % (cmd, args[0]))
                return
        FTPHandler.process_command(self, cmd, *args, **kwargs)


class PairAuthorizer(DummyAuthorizer):
    """Takes each user name and password pair exactly as listed (the list is read at each login)."""

    def __init__(self, accounts, root):
        super().__init__()
        self.accounts = accounts
        self.root = root

    def validate_authentication(self, username, password, handler):
        if (username, password) not in read_pairs(self.accounts):
            raise AuthenticationFailed("Authentication failed.")
        if not self.has_user(username):
            home = os.path.join(self.root, username)
            os.makedirs(home, exist_ok=True)
            self.add_user(username, "", home, perm="elradfmwMT")


def read_pairs(path):
    pairs = []
    with open(path, encoding="utf-8") as f:
        for line in f:
            line = line.rstrip("\n")
            if line and not line.startswith("#"):
                user, password = line.split("\t", 1)
                pairs.append((user, password))
    return pairs


def main():
    root = os.path.abspath(sys.argv[1])
    ports = [int(p) for p in sys.argv[2:]] or [21]
    accounts = os.path.join(os.path.dirname(os.path.abspath(__file__)), "accounts.txt")
    handler = ActivationRefusingHandler
    handler.authorizer = PairAuthorizer(accounts, root)
    handler.permit_foreign_addresses = True
    servers = [ThreadedFTPServer(("127.0.0.1", port), handler, ioloop=IOLoop()) for port in ports]
    for server in servers[1:]:
        threading.Thread(target=server.serve_forever, daemon=True).start()
    servers[0].serve_forever()


if __name__ == "__main__":
    main()
