<!-- Reply of the sponsor server stand-in, which refuses every login. -->
Username not existed
