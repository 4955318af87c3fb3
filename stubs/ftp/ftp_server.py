#!/usr/bin/python3
"""Stand-in for the suite's FTP servers (update, file, backup, activation and LAN servers).

A real FTP server: Debian's pyftpdlib, on loopback. Every account that the parts' code (or a
part's settings) names is listed in accounts.txt beside this file as "user<TAB>password"; one
user may have several passwords. Each user's home is ROOT/<user>, made at its first login, with
full rights. Usage: ftp_server.py ROOT PORT [PORT ...]
"""
import os
import sys
import threading

from pyftpdlib.authorizers import AuthenticationFailed, DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.ioloop import IOLoop
from pyftpdlib.servers import ThreadedFTPServer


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
    handler = FTPHandler
    handler.authorizer = PairAuthorizer(accounts, root)
    handler.permit_foreign_addresses = True
    servers = [ThreadedFTPServer(("127.0.0.1", port), handler, ioloop=IOLoop()) for port in ports]
    for server in servers[1:]:
        threading.Thread(target=server.serve_forever, daemon=True).start()
    servers[0].serve_forever()


if __name__ == "__main__":
    main()
