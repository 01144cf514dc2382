#!/usr/bin/env python3
# Stand-in for OneSignal's REST "create notification" endpoint (POST /api/v1/notifications) that ServerZeroCore's
# CLS_PushNotifications posts to. It checks the request as that endpoint needs it (Basic authorization, JSON body
# with app_id, contents and an audience: include_player_ids or filters), keeps each accepted notification as
# <dataFolder>/<n>.json ({"authorization": ..., "notification": <body>}) and answers {"id", "recipients"};
# a request it cannot accept gets {"errors": [...]} with status 400.
# Usage: python3 push_server.py <port> <dataFolder>     (listens on 127.0.0.1:<port>)
import json
import os
import sys
import uuid
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
        authorization = self.headers.get("Authorization") or ""
        errors = []
        try:
            notification = json.loads(body.decode("utf-8"))
        except ValueError as ex:
            notification, errors = {}, ["Invalid JSON: %s" % ex]
        if self.path != "/api/v1/notifications":
            errors.append("Unknown path %s" % self.path)
        if not authorization.startswith("Basic ") or not authorization[6:].strip():
            errors.append("Missing REST API key")
        for field in ("app_id", "contents"):
            if not notification.get(field):
                errors.append("%s is required" % field)
        if not notification.get("include_player_ids") and not notification.get("filters"):
            errors.append("You must include which players, segments, or tags you wish to send this notification to.")
        if errors:
            return self.reply(400, {"errors": errors})
        folder = sys.argv[2]
        os.makedirs(folder, exist_ok=True)
        number = len([x for x in os.listdir(folder) if x.endswith(".json")]) + 1
        with open(os.path.join(folder, "%d.json" % number), "w", encoding="utf-8") as f:
            json.dump({"authorization": authorization, "notification": notification}, f, ensure_ascii=False)
        self.reply(200, {"id": str(uuid.uuid4()), "recipients": len(notification.get("include_player_ids") or [])})

    def reply(self, status, answer):
        data = json.dumps(answer).encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler)
    print("Push stand-in listening on 127.0.0.1:%s" % sys.argv[1], flush=True)
    server.serve_forever()
